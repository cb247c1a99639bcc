/*
 * Table and column names for saved report filter conditions, with columns for the user, the form
 * name and the culture.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command For ReportFilterCondition
    /// </summary>
    public class __ReportFilterCondition
    {
        public const string TableReportFilterCondition = "ReportFilterCondition";

        public const string ColumnReportFilterConditionID = "ReportFilterCondition_ID";
        public const string ColumnUserName = "User_Name";
        public const string ColumnFormName = "FormName";
        /// <summary>
        /// FilterCondition and PreviewText are separate columns, so a stored condition and its
        /// preview text are kept in two fields.
        /// </summary>
        public const string ColumnFilterCondition = "FilterCondition";
        public const string ColumnPreviewText = "PreviewText";
        public const string ColumnDescription = "Description";
        public const string ColumnIsDefault = "IsDefault";
        public const string ColumnCulture = "Culture";
    }
}
