/*
 * Names the database objects for badge logic, held in three linked tables: logic sets, their
 * conditions and the conditions' expressions. Each child class carries its parent's ID as both
 * parameter and column. A condition holds BadgeLogic_ID, and an expression holds
 * BadgeLogicCond_ID. Code that loads or saves a whole set goes through these parent keys, level by
 * level. As const strings, the values are compiled into every caller.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __BadgeLogic
    {
        #region BadgeLogic
        public const string TableBadgeLogic = "BadgeLogic";
        public const string SPCreateBadgeLogic = "ID_BadgeLogicCreate";
        public const string SPReadBadgeLogic = "ID_BadgeLogicRead";
        public const string SPUpdateBadgeLogic = "ID_BadgeLogicUpdate";
        public const string SPDeleteBadgeLogic = "ID_BadgeLogicDelete";
        /// <summary>
        /// This serialized read sits beside the ordinary read. Its data is reached through
        /// ColumnSerializedData, which, unlike the other columns here, has no parameter partner in
        /// this class.
        /// </summary>
        public const string SPSerializedReadBadgeLogic = "ID_BadgeLogicReadSerialized";

        public const string SPParamBadgeLogicID = "@BadgeLogic_ID";
        public const string SPParamName = "@Name";
        public const string SPParamCardDesignID = "@CardDesign_ID";
        public const string SPParamIdentity = "@Identity";

        public const string ColumnBadgeLogicID = "BadgeLogic_ID";
        public const string ColumnName = "Name";
        public const string ColumnCardDesignID = "CardDesign_ID";
        public const string ColumnSerializedData = "SerializedData";


        #endregion
    }

    public class __BadgeLogicCondition
    {
        #region BadgeLogicCondition
        public const string TableBadgeLogicCondition = "BadgeLogicCondition";
        public const string SPCreateBadgeLogicCondition = "ID_BadgeLogicConditionCreate";
        public const string SPReadBadgeLogicCondition = "ID_BadgeLogicConditionRead";
        public const string SPUpdateBadgeLogicCondition = "ID_BadgeLogicConditionUpdate";
        public const string SPDeleteBadgeLogicCondition = "ID_BadgeLogicConditionDelete";
        /// <summary>
        /// This read is named for the logic set, the parent level. The condition classes pass the
        /// parent key through SPParamBadgeLogicID, whose value is the same as in __BadgeLogic.
        /// </summary>
        public const string SPReadBadgeLogicConditionByLogicSet = "ID_BadgeLogicConditionReadByLogicSet";

        /// <summary>
        /// A condition has two IDs: its own key, followed by the key of the logic set it belongs
        /// to.
        /// </summary>
        public const string SPParamBadgeLogicCondID = "@BadgeLogicCond_ID";
        public const string SPParamBadgeLogicID = "@BadgeLogic_ID";
        public const string SPParamName = "@Name";
        public const string SPParamCardDesignID = "@CardDesign_ID";
        /// <summary>
        /// Seq appears for both conditions and expressions as a parameter and a column, with the
        /// same text in both classes.
        /// </summary>
        public const string SPParamSeq = "@Seq";
        public const string SPParamIdentity = "@Identity";


        public const string ColumnBadgeLogicCondID = "BadgeLogicCond_ID";
        public const string ColumnBadgeLogicID = "BadgeLogic_ID";
        public const string ColumnName = "Name";
        public const string ColumnCardDesignID = "CardDesign_ID";
        public const string ColumnSeq = "Seq";

        #endregion
    }

    public class __BadgeLogicExpression
    {
        #region BadgeLogicExpression
        public const string TableBadgeLogicExpression = "BadgeLogicExpression";
        public const string SPCreateBadgeLogicExpression = "ID_BadgeLogicExpressionCreate";
        public const string SPReadBadgeLogicExpression = "ID_BadgeLogicExpressionRead";
        /// <summary>
        /// This read is named for the condition set. It pairs with SPParamBadgeLogicCondID, whose
        /// value matches the condition's own key in __BadgeLogicCondition.
        /// </summary>
        public const string SPReadBadgeLogicExpressionByCondSet = "ID_BadgeLogicExpressionReadByCondSet";
        public const string SPUpdateBadgeLogicExpression = "ID_BadgeLogicExpressionUpdate";
        public const string SPDeleteBadgeLogicExpression = "ID_BadgeLogicExpressionDelete";

        public const string SPParamBadgeLogicExpID = "@BadgeLogicExp_ID";
        public const string SPParamBadgeLogicCondID = "@BadgeLogicCond_ID";
        public const string SPParamValue = "@Value";
        public const string SPParamOperator = "@Operator";
        /// <summary>
        /// DBTable and DBField are ordinary parameter and column names for an expression row. Their
        /// own values are stored as data, not used here as identifiers.
        /// </summary>
        public const string SPParamDBTable = "@DBTable";
        public const string SPParamDBField = "@DBField";
        public const string SPParamSeq = "@Seq";
        public const string SPParamIdentity = "@Identity";

        public const string ColumnBadgeLogicExpID = "BadgeLogicExp_ID";
        public const string ColumnBadgeLogicCondID = "BadgeLogicCond_ID";
        public const string ColumnValue = "Value";
        public const string ColumnOperator = "Operator";
        public const string ColumnDBTable = "DBTable";
        public const string ColumnDBField = "DBField";
        public const string ColumnSeq = "Seq";


        #endregion
    }
}
