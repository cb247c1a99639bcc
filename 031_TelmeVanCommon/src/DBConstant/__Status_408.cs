/*
 * Names two time-zone status procedures, four parameter names and the six common status columns.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Status_408
    {
        public const string SPTimeZoneStatus = "ID_Status_408";
        public const string SPTimeZoneStatusIndex = "ID_Status_408_TzIndex";
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamSourceId = "@Source_ID";
        public const string SPParamCount = "@Count";
        public const string SPParamMercuryIndex = "@Mercury_Index";

        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnName = "Name";
    }
}
