/*
 * Table and column names for per-user report layout settings, covering the printed-by and
 * printed-on lines, the logo, the alternate colour, page display and button images.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command For ReportSetting
    /// </summary>
    public class __ReportSetting
    {
        public const string TableReportSetting = "ReportSetting";

        public const string ColumnReportSettingID = "ReportSetting_ID";
        public const string ColumnUserName = "User_Name";
        /// <summary>
        /// Some values use underscores (ShowPrinted_By, Alternate_Color, Show_Pages) and others do
        /// not, so each must be copied exactly.
        /// </summary>
        public const string ColumnShowPrintedBy = "ShowPrinted_By";
        public const string ColumnShowPrintedOn = "ShowPrinted_On";
        public const string ColumnLogo = "Logo";
        public const string ColumnShowLogo = "ShowLogo";
        public const string ColumnAlternateColor = "Alternate_Color";
        public const string ColumnShowColor = "ShowColor";
        public const string ColumnShowPages = "Show_Pages";
        /// <summary>
        /// The Enable* and Show* columns have separate names, so whether an option is enabled and
        /// whether it is shown are held in two columns.
        /// </summary>
        public const string ColumnEnableShowLogo = "EnableShowLogo";
        public const string ColumnEnableAlternateColor = "EnableAlternateColor";
        public const string ColumnClearButtonLogo = "ClearButtonLogo";
        public const string ColumnSaveButtonLogo = "SaveButtonLogo";
        public const string ColumnDeleteButtonLogo = "DeleteButtonLogo";
        public const string ColumnPreviewButtonLogo = "PreviewButtonLogo";
    }
}
