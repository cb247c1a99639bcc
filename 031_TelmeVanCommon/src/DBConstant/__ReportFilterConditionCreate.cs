/*
 * Names the ID_ReportFilterConditionCreate stored procedure and its parameters. Besides
 * @P_ReportFilterCondition_ID, the procedure has a separate @P_ReportFilterCondition_ID_OUT name
 * and a @P_MESSAGE name. Callers must bind each one under the exact name given here.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ReportFilterConditionCreate
    {
        public const string IDReportFilterConditionCreate = "ID_ReportFilterConditionCreate";
        public const string SPParamReportFilterConditionID = "@P_ReportFilterCondition_ID";
        public const string SPParamUserName = "@P_User_Name";
        public const string SPParamFormName = "@P_FormName";
        public const string SPParamFilterCondition = "@P_FilterCondition";
        public const string SPParamPreviewText = "@P_PreviewText";
        public const string SPParamDescription = "@P_Description";
        public const string SPParamIsDefault = "@P_IsDefault";
        public const string SPParamCulture = "@P_Culture";
        public const string SPParamMODE = "@P_MODE";
        public const string SPParamMESSAGE = "@P_MESSAGE";
        /// <summary>
        /// This value is a separate string from SPParamReportFilterConditionID, so the two bind to
        /// different parameters.
        /// </summary>
        public const string SPParamReportFilterConditionIDOUT = "@P_ReportFilterCondition_ID_OUT";
    }
}
