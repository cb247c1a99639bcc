/*
 * Names the access-control reader status procedure, its @SCP_ID and @Source_ID parameter names and
 * the six common status columns; no @Count name is declared here.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Status_407
    {
        public const string SPAccessControlReaderStatus = "ID_Status_407";
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamSourceId = "@Source_ID";

        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnName = "Name";
    }
}
