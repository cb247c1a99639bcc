/*
 * Names the SCP user-tag status procedure, its single @SCP_ID parameter and the six common status
 * columns.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Status_410
    {
        public const string SPScpUserTagStatus = "ID_Status_410";
        public const string SPParamScpId = "@SCP_ID";

        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnName = "Name";
    }
}
