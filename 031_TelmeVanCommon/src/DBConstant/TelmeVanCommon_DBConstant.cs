/*
 * Holds the string names that data-access code uses for database tables, stored procedures,
 * procedure parameters and result columns, with one class of constants per table. Parameter names
 * carry a leading @, while column names do not, so the two sets are not interchangeable even where
 * the base word matches. The three bitmap-logic classes chain by key: a condition row carries a
 * BitmapLogic_ID and an expression row carries a BitmapLogicCond_ID. Because these are const,
 * their values are copied into every assembly that references them, so changing one means
 * rebuilding those callers.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Several classes reuse short member names such as SPParamName and ColumnName, and these are
    /// told apart only by the class name, so callers must qualify each one.
    /// </summary>
    public class __BitmapLogic
    {
        public const string TableBitmapLogic = "BitmapLogic";

        public const string SPCreateBitmapLogic = "ID_BitmapLogicCreate";
        public const string SPUpdateBitmapLogic = "ID_BitmapLogicUpdate";
        public const string SPReadBitmapLogic = "ID_BitmapLogicRead";
        public const string SPDeleteBitmapLogic = "ID_BitmapLogicDelete";

        /// <summary>
        /// Each parameter constant differs from its column constant only by the @ prefix. Pass the
        /// @ form to a command parameter and the bare form to a result-column lookup.
        /// </summary>
        public const string SPParamBitmapLogicID = "@BitmapLogic_ID";
        public const string SPParamName = "@Name";
        public const string SPParamImage = "@Image";
        public const string SPParamIdentity = "@Identity";

        public const string ColumnBitmapLogicID = "BitmapLogic_ID";
        public const string ColumnName = "Name";
        public const string ColumnImage = "Image";
    }

    public class __BitmapLogicCondition
    {
        public const string TableBitmapLogicCondition = "BitmapLogicCondition";

        public const string SPCreateBitmapLogicCondition = "ID_BitmapLogicConditionCreate";
        public const string SPUpdateBitmapLogicCondition = "ID_BitmapLogicConditionUpdate";
        public const string SPReadBitmapLogicCondition = "ID_BitmapLogicConditionRead";
        public const string SPDeleteBitmapLogicCondition = "ID_BitmapLogicConditionDelete";
        /// <summary>
        /// Besides the four create, read, update and delete procedures, conditions can also be read
        /// by parent logic set or in serialized form.
        /// </summary>
        public const string SPReadBitmapLogicConditionByLogicSet = "ID_BitmapLogicConditionReadByLogicSet";
        public const string SPReadBitmapLogicConditionSerialized = "ID_BitmapLogicConditionReadSerialized";

        public const string SPParamBitmapLogicCondID = "@BitmapLogicCond_ID";
        public const string SPParamBitmapLogicID = "@BitmapLogic_ID";
        public const string SPParamName = "@Name";
        public const string SPParamImage = "@Image";
        /// <summary>
        /// Seq appears on conditions and expressions but not on the parent logic table.
        /// </summary>
        public const string SPParamSeq = "@Seq";
        public const string SPParamIdentity = "@Identity";

        public const string ColumnBitmapLogicCondID = "BitmapLogicCond_ID";
        public const string ColumnBitmapLogicID = "BitmapLogic_ID";
        public const string ColumnName = "Name";
        public const string ColumnImage = "Image";
        public const string ColumnSerializedData = "SerializedData";
        public const string ColumnSeq = "Seq";
    }

    public class __BitmapLogicExpression
    {
        public const string TableBitmapLogicExpression = "BitmapLogicExpression";

        public const string SPCreateBitmapLogicExpression = "ID_BitmapLogicExpressionCreate";
        public const string SPReadBitmapLogicExpression = "ID_BitmapLogicExpressionRead";
        /// <summary>
        /// Expressions are read as a set per condition, which matches the BitmapLogicCond_ID key
        /// that each expression row holds.
        /// </summary>
        public const string SPReadBitmapLogicExpressionByCondSet = "ID_BitmapLogicExpressionReadByCondSet";
        public const string SPUpdateBitmapLogicExpression = "ID_BitmapLogicExpressionUpdate";
        public const string SPDeleteBitmapLogicExpression = "ID_BitmapLogicExpressionDelete";

        public const string SPParamBitmapLogicExpID = "@BitmapLogicExp_ID";
        public const string SPParamBitmapLogicCondID = "@BitmapLogicCond_ID";
        public const string SPParamValue = "@Value";
        public const string SPParamOperator = "@Operator";
        /// <summary>
        /// DBTable and DBField are passed as ordinary values, next to Value and Operator, rather
        /// than used as identifiers in these names.
        /// </summary>
        public const string SPParamDBTable = "@DBTable";
        public const string SPParamDBField = "@DBField";
        public const string SPParamSeq = "@Seq";
        public const string SPParamIdentity = "@Identity";

        public const string ColumnBitmapLogicExpID = "BitmapLogicExp_ID";
        public const string ColumnBitmapLogicCondID = "BitmapLogicCond_ID";
        public const string ColumnValue = "Value";
        public const string ColumnOperator = "Operator";
        public const string ColumnDBTable = "DBTable";
        public const string ColumnDBField = "DBField";
        public const string ColumnSeq = "Seq";
    }

    public class __Building
    {
        public const string TableBuilding = "Building";
        
        /// <summary>
        /// The key column is spelled Building_Id, unlike the _ID suffix used in the other classes,
        /// so copy the string exactly.
        /// </summary>
        public const string ColumnBuildingId = "Building_Id";
    }

    public class __Camera
    {
        public const string TableCamera = "Camera";

        public const string SPCreateCamera = "ID_CameraCreate";
        public const string SPReadCamera = "ID_CameraRead";
        public const string SPUpdateCamera = "ID_CameraUpdate";
        public const string SPDeleteCamera = "ID_CameraDelete";
        /// <summary>
        /// The constant is named for available cameras, but the procedure it names is
        /// ID_CameraLookup. Callers reach it only through the constant name.
        /// </summary>
        public const string SPAvailableCamera = "ID_CameraLookup";

        /// <summary>
        /// SITE_ID is a parameter that has no matching column constant in this class.
        /// </summary>
        public const string SPParamSiteID = "@SITE_ID";
        public const string SPParamCameraID = "@Camera_ID";
        public const string SPParamNVRID = "@NVR_ID";
        public const string SPParamCameraExtID = "@Camera_Ext_ID";

        public const string ColumnCameraID = "Camera_ID";
        public const string ColumnNVRID = "NVR_ID";
        public const string ColumnCameraExtID = "Camera_Ext_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
    }
}
