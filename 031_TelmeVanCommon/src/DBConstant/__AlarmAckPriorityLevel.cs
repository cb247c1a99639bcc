/*
 * Names alarm acknowledgement priority levels. Each row is keyed by AlarmAckPriorityLevel_ID and
 * holds a PriorityLevel_ID, a flags value and a user ID. Create and update share one procedure
 * string, and there is also a lookup procedure.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AlarmAckPriorityLevel
    {
        #region AlarmAckPriorityLevel

        public const string TableAlarmAckPriorityLevel = "AlarmAckPriorityLevel";
        public const string SPCreateAlarmAckPriorityLevel = "ID_AlarmAckPriorityLevelCreateUpdate";
        public const string SPReadAlarmAckPriorityLevel = "ID_AlarmAckPriorityLevelRead";
        public const string SPUpdateAlarmAckPriorityLevel = "ID_AlarmAckPriorityLevelCreateUpdate";
        public const string SPDeleteAlarmAckPriorityLevel = "ID_AlarmAckPriorityLevelDelete";
        public const string SPLookupAlarmAckPriorityLevel = "ID_AlarmAckPriorityLevelLookup";
        public const string SPParamAlarmAckPriorityLevelID = "@AlarmAckPriorityLevel_ID";
        public const string SPParamPriorityLevelID = "@PriorityLevel_ID";
        public const string SPParamAlarmAckPriorityFlags = "@AlarmAckPriorityFlags";
        public const string SPParamUserID = "@UserID";
        public const string ColumnAlarmAckPriorityLevelID = "AlarmAckPriorityLevel_ID";
        public const string ColumnPriorityLevelID = "PriorityLevel_ID";
        /// <summary>
        /// PriorityName has no parameter partner in this class, so it is only read from results,
        /// never written through these names.
        /// </summary>
        public const string ColumnPriorityName = "PriorityName";
        public const string ColumnAlarmAckPriorityFlags = "AlarmAckPriorityFlags";
        public const string ColumnUserID = "UserID";

        #endregion
    }
}
