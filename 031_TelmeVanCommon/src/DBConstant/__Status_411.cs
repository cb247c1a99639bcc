/*
 * Names the monitor-point group status procedure and a companion _Names procedure, together with
 * four parameter names and the six common status columns.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Status_411
    {
        public const string SPMonitorPointGroupStatus = "ID_Status_411";
        public const string SPMonitorPointGroupNameRead = "ID_Status_411_Names";
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamSourceId = "@Source_ID";
        public const string SPParamTypeId = "@Type_ID";
        public const string SPParamMonitorPointGroupId = "@MonitorPointGroupId";

        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnName = "Name";
    }
}
