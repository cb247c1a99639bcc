/*
 * Maps each report to the name of the stored procedure that produces it, and names the three
 * parameters these report procedures take. A call uses one of the REPORT_ names as the procedure
 * and supplies the filter parameters under the names at the end of the class. In several constants
 * the name differs from the value, so search for the value, not the constant name, when tracing a
 * procedure in the database.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ReportStoredProcedure
    {
        public const string REPORTAccessGroupJournal = "REPORT_AccessGroupJournal";
        public const string REPORTCardJournal = "REPORT_CardJournal";
        /// <summary>
        /// Value is REPORT_NdeOfflineLastSync, which is longer than the constant name suggests.
        /// </summary>
        public const string REPORTNdeLastSync = "REPORT_NdeOfflineLastSync";
        /// <summary>
        /// Value ends in BatteryLife, not Battery.
        /// </summary>
        public const string REPORTNdeBattery = "REPORT_NdeBatteryLife";
        public const string REPORTNdeHoliday = "REPORT_NdeHoliday";
        public const string REPORTNdeTimeZone = "REPORT_NdeTimeZone";
        public const string REPORTMuster = "REPORT_Muster";
        public const string REPORTNdeLock = "REPORT_NdeLock";
        public const string REPORTEngageGateway = "REPORT_EngageGateway";
        public const string REPORTCardFormats = "REPORT_CardFormats";
        public const string REPORTAccessAreas = "REPORT_AccessAreas";
        public const string REPORTAccessRights = "REPORT_AccessRights";
        public const string REPORTAccessGroupsWithCardholders = "REPORT_AccessGroupsWithCardholders";
        public const string REPORTCardHoldersInAccessGroups = "REPORT_CardHoldersInAccessGroups";
        public const string REPORTFilterAccessRightsDoorElevators = "REPORT_FilterAccessRightsDoorElevators";
        /// <summary>
        /// This is the only constant whose name keeps an underscore from its value.
        /// </summary>
        public const string REPORTFilterAccessRightsCardholders_Detail = "REPORT_FilterAccessRightsCardholders_Detail";
        public const string REPORTChannels = "REPORT_Channels";
        public const string REPORTDST = "REPORT_DST";
        public const string REPORTHolidays = "REPORT_Holidays";
        public const string REPORTIcons = "REPORT_Icons";
        public const string REPORTMaps = "REPORT_Maps";
        public const string REPORTMonitorPointGroup = "REPORT_MonitorPointGroup";
        public const string REPORTReader = "REPORT_Reader";
        public const string REPORTControllers = "REPORT_Controllers";
        public const string REPORTIOs = "REPORT_IOs";
        public const string REPORTSites = "REPORT_Sites";
        public const string REPORTInputs = "REPORT_Inputs";
        public const string REPORTOutputs = "REPORT_Outputs";
        public const string REPORTElevators = "REPORT_Elevators";
        public const string REPORTElevatorGroups = "REPORT_ElevatorGroups";
        /// <summary>
        /// The value uses the short form ElevAccessLevels, in the plural, so it cannot be found by
        /// the constant name.
        /// </summary>
        public const string REPORTElevatorAccessLevel = "REPORT_ElevAccessLevels";
        public const string REPORTControlPoint = "REPORT_ControlPoint";
        public const string REPORTMonitorPoint = "REPORT_MonitorPoint";
        public const string REPORTDoors = "REPORT_Doors";
        public const string REPORTDoorGroups = "REPORT_DoorGroups";
        public const string REPORTAccessLevels = "REPORT_AccessLevels";
        public const string REPORTTimeZones = "REPORT_TimeZones";
        public const string REPORTAccessGroups = "REPORT_AccessGroups";
        public const string REPORTAlarmAck = "REPORT_AlarmAck";
        /// <summary>
        /// Value is the plural REPORT_Transactions.
        /// </summary>
        public const string REPORTTransaction = "REPORT_Transactions";
        public const string REPORTTransactionWithDeviceLinks = "REPORT_TransactionsWithDeviceLinks";
        public const string REPORTPrintJournal = "REPORT_PrintJournal";
        public const string REPORTTriggerProcedure = "REPORT_TriggerProcedure";
        public const string REPORTRackArmorUsage = "REPORT_RackArmorUsage";
        public const string REPORTEngageLockSummary = "REPORT_EngageLockSummary";
        public const string REPORTResidentActivity = "REPORT_ResidentActivity";
        public const string SPParamWhere= "@Where";
        public const string SPParamCardHolderFilter = "@CardHolderFilter";
        public const string SPParamUserID = "@userId";
    }
}
