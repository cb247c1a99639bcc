/*
 * Names the access-area status procedure and an _AccessAreaIndex variant, together with three
 * parameter names and the six common status columns.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Status_412
    {
        public const string SPAccessAreaStatus = "ID_Status_412";
        public const string SPAccessAreaStatusIndex = "ID_Status_412_AccessAreaIndex";
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamSourceId = "@Source_ID";
        public const string SPParamMercuryIndex = "@Mercury_Index";

        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnName = "Name";
    }
}
