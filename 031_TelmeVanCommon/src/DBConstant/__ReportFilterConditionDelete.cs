/*
 * Names the delete procedure and its parameters. The ID name matches the one in the create class.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ReportFilterConditionDelete
    {
        public const string IDReportFilterConditionDelete = "ID_ReportFilterConditionDelete";
        public const string ReportFilterConditionID = "@P_ReportFilterCondition_ID";
        public const string SPParamMESSAGE = "@P_MESSAGE";
        public const string SPParamDEPENDENCY = "@P_DEPENDENCY";
    }
}
