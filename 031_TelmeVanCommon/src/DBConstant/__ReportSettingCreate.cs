/*
 * Names the ID_ReportSettingCreate procedure and its per-user parameters. The logo and
 * alternate-colour settings each have a Show value and an EnableShow value, passed as separate
 * parameters.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ReportSettingCreate
    {
        public const string IDReportSettingCreate = "ID_ReportSettingCreate";
        public const string SPParamUserName = "@P_User_Name";
        public const string SPParamShowPrintedBy = "@P_ShowPrinted_By";
        public const string SPParamShowPrintedOn = "@P_ShowPrinted_On";
        public const string SPParamLogo = "@P_Logo";
        public const string SPParamShowLogo = "@P_ShowLogo";
        public const string SPParamAlternateColor = "@P_Alternate_Color";
        public const string SPParamShowColor = "@P_ShowColor";
        public const string SPParamShowPages = "@P_Show_Pages";
        public const string SPParamEnableShowLogo = "@P_EnableShowLogo";
        public const string SPParamEnableAlternateColor = "@P_EnableAlternateColor";
    }
}
