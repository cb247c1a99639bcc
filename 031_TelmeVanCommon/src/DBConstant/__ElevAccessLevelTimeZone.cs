/*
 * Holds the table, create, read, update and delete procedure names, parameters and columns for
 * elevator access level time zones, with each parameter being its column name plus an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ElevAccessLevelTimeZone
    {
        public const string TableElevAccessLevelTimeZone = "ElevAccessLevelTimeZone";

        public const string SPCreateElevAccessLevelTimeZone = "ID_ElevAccessLevelTimeZoneCreate";
        public const string SPReadElevAccessLevelTimeZone = "ID_ElevAccessLevelTimeZoneRead";
        public const string SPUpdateElevAccessLevelTimeZone = "ID_ElevAccessLevelTimeZoneUpdate";
        public const string SPDeleteElevAccessLevelTimeZone = "ID_ElevAccessLevelTimeZoneDelete";
        
        public const string SPParamElevAccessLevelId = "@ElevAccessLevel_ID";
        public const string SPParamRelayNumber = "@RelayNumber";
        public const string SPParamTimeZoneId = "@TimeZone_ID";
        
        /// <summary>
        /// ElevAccessLevel_ID is the same string as the key column in __ElevAccessLevel.
        /// </summary>
        public const string ColumnElevAccessLevelId = "ElevAccessLevel_ID"; 
        public const string ColumnRelayNumber = "RelayNumber";
        public const string ColumnTimeZoneId = "TimeZone_ID";
    }
}
