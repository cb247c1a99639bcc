/*
 * Table and column names for stored report definitions, kept as compile-time string constants;
 * this class names no procedure, only the ReportDefinition table.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command For ReportDefinition
    /// </summary>
    public class __ReportDefinition
    {
        public const string TableReportDefinition = "ReportDefinition";

        public const string ColumnReportDefinitionID = "ReportDefinition_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
        public const string ColumnType = "Type";
        public const string ColumnDefinition = "Definition";
        public const string ColumnAvailableAll = "AvailableAll";
        public const string ColumnActive = "Active";
        public const string ColumnLastUpdate = "LastUpdate";
        /// <summary>
        /// The user column is User_Name, the same string used by the report filter and report
        /// setting classes.
        /// </summary>
        public const string ColumnUserName = "User_Name";
    }
}
