/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Names the DayFlag table, its read procedure, two parameters and five result columns. Only
    /// DayFlag and UsrDefined have both a parameter and a column.
    /// </summary>
    public class __DayFlag
    {
        
        #region Retrieve Data
        public const string TableDayFlag = "DayFlag";
        public const string SPReadDayFlag = "ID_DayFlagRead";

        #region Parameter
        public const string SPParamDayFlag = "@DayFlag";
        public const string SPParamUsrDefined = "@UsrDefined"; 
        #endregion

        #region Column Names
        public const string ColumnDayFlag = "DayFlag";
        public const string ColumnName = "Name";
        public const string ColumnAbrev = "Abrev";
        public const string ColumnDescription = "Description";
        public const string ColumnUsrDefined = "UsrDefined";
        #endregion

        #endregion
    }
}
