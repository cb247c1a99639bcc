/*
 * Names the ID_ReportDefinitionCreate stored procedure and its parameters. Each parameter name
 * already includes the @ prefix that SQL Server parameters use, so callers pass these names
 * unchanged.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ReportDefinitionCreate
    {
        public const string IDReportDefinitionCreate = "ID_ReportDefinitionCreate";
        public const string SPParamReportDefinitionID = "@P_ReportDefinition_ID";
        public const string SPParamName = "@P_Name";
        public const string SPParamDescription = "@P_Description";
        public const string SPParamType = "@P_Type";
        public const string SPParamDefinition = "@P_Definition";
        public const string SPParamAvailable = "@P_Available";
        public const string SPParamActive = "@P_Active";
        public const string SPParamLastUpdate = "@P_LastUpdate";
        public const string SPParamUserName = "@P_User_Name";
        public const string SPParamMode = "@P_Mode";
    }
}
