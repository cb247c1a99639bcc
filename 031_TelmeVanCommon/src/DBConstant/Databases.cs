/*
 * Holds names for database-level lookups and schema utilities: stored procedures that read keys,
 * maximum values, server details, SQL version, data types and default-value checks. Alongside each
 * procedure name it keeps the parameter and result column names that procedure uses. Most groups
 * are flat classes of const strings. __DataManagement instead nests classes so that a name reads
 * as a path; for example, __DataManagement.DataType.StoreProcedures.Read.Name yields
 * "ID_DataTypeRead".
 */
namespace TelmeVan.Common.DBConstant;

public class __DatabaseKeyScan
{
    public const string SPReadKeyID = "ID_KEYRead";
    public const string SPParamTblName = "@tblname";
    public const string SPParamKeyName = "@keyname";
    public const string ColumnKeyID = "Key_ID";
}
public class __DatabaseMaxValue
{
    public const string SPReadMaxValue = "ID_ReadMaxValue";
    public const string SPParamTblName = "@Table";
    public const string SPParamFldName = "@Field";
    /// <summary>
    /// This is the single result column read back from ID_ReadMaxValue.
    /// </summary>
    public const string ColumnMax_Value = "Max_Value";
}
public class __DataManagement
{
    // Stored Procedures 
    public const string SP_AddForeignKey = "ID_AddUserTableForeignKey";
    public const string SPUserTable_NoCascade_FKCreate = "ID_UserTable_NoCascade_FKCreate";
    public const string SPCardHolderExtDFConstraintDelete = "ID_CardHolderExtDFConstraintDelete";

    // Column Names
    public const string ColumnTable = "TableName";
    public const string ColumnField = "FieldName";

    // Params
    public const string SPParamFieldName = "@FieldName";

    /// <summary>
    /// Const members are implicitly static and cannot be reached through an instance. The public
    /// parameterless constructors in this nested tree are therefore never needed to read a value,
    /// and the classes act only as name scopes.
    /// </summary>
    public class DataType
    {
        public DataType() { }
        public class StoreProcedures
        {
            public StoreProcedures() { }
            public class Read
            {
                public const string Name = "ID_DataTypeRead";
                public Read() { }
                public class Params
                {
                    /// <summary>
                    /// Columns.DataType_ID below has the same member name but holds "DataType_ID"
                    /// without the @. The nested class in the path decides whether a caller gets
                    /// the parameter or the column.
                    /// </summary>
                    public const string DataType_ID = "@DataType_ID";
                    public Params() { }
                }
            }
        }
        
        public class Columns
        {
            public const string DataType_ID = "DataType_ID";
            public const string SQLName = "SQLName";
            public const string Description = "Description";
            public const string WizardText = "WizardText";
            public const string ShowScale = "ShowScale";
            public const string ShowPrecision = "ShowPrecision";
            public const string ShowLength = "ShowLength";
            public const string ShowAllowNulls = "ShowAllowNulls";
            /// <summary>
            /// These two column names have the same text as __SQLVersion.NamedVersionSql2000 and
            /// NamedVersionSql2005.
            /// </summary>
            public const string SQL2000 = "SQL2000";
            public const string SQL2005 = "SQL2005";
            public const string ReqdDbVersion = "ReqdDbVersion";
            public const string DotNetType = "DotNetType";
            public const string MinimumValue = "MinimumValue";
            public const string MaximumValue = "MaximumValue";
            public const string FixedLength = "FixedLength";
            public const string MaximumLength = "MaximumLength";
            public const string DefaultLength = "DefaultLength";
            public const string DefaultScale = "DefaultScale";
            public const string DefaultPrecision = "DefaultPrecision";
            public const string ShowDefault = "ShowDefault";
            public const string TextQualifier = "TextQualifier";
        }
    }

    /// <summary>
    /// SP_ValidDefault keeps the procedure name, its three parameters and its two result columns
    /// under one nested class. DataType splits the equivalent names between StoreProcedures and
    /// Columns.
    /// </summary>
    public class SP_ValidDefault
    {
        public const string Name = "ID_ValidDefault";

        public class Columns
        {
            //Return values for the Stored Procedure
            public const string ErrorNum = "ErrorNum";
            public const string ErrorMsg = "ErrorMsg";
        }
        
        public class Params
        {
            public const string VarType = "@vartype";
            public const string Length = "@length";
            public const string DefaultValue = "@default";
        }
    }
}
public class __DBServerInfo
{
    public const string SPReadDBServerInfo = "ID_DBServerInfo";

    public const string ColumnDB = "DB";
    public const string ColumnVersion = "Version";
    public const string ColumnLevel = "Level";
    public const string ColumnEdition = "Edition";
    public const string ColumnEngine = "Engine";
    public const string ColumnLicense = "License";
    public const string ColumnMachine = "Machine";
    public const string ColumnInstance = "Instance";
    public const string ColumnServer = "Server";
}
/// <summary>
/// The procedure takes two ID parameters, and its result is read from the single column named by
/// ColumnMercuryIndex.
/// </summary>
public class __GetMercuryIndexForDatabaseID
{
    public const string SPGetMercuryIndexForDatabaseID = "ID_GetMercuryIndexForDatabaseID";
    public const string SPParamSourceItemID = "@SourceItem_ID";
    public const string SPParamSourceTypeID = "@SourceType_ID";
    public const string ColumnMercuryIndex = "MercuryIndex";
}
public class __SQLVersion
{
    public const string SP_SQLVersion = "ID_SQLVersion";

    public const string Column_SQLVersion = "SQL_Version";
    public const string Column_ProductLevel = "Product_Level";
    public const string Column_SQLEdition = "SQL_Edition";
    public const string Column_SqlVersionName = "SQL_Version_Name";

    /// <summary>
    /// Unlike the column names above, these three constants are plain values, not names of database
    /// objects.
    /// </summary>
    public const string NamedVersionSql2000 = "SQL2000";
    public const string NamedVersionSql2005 = "SQL2005";
    public const string NamedVersionUnknown = "UNKNOWN";
}
