/*
 * Gives sixty read-only role names, each forwarded from a distinct member of LookupTableStrings.
 * Nothing is stored or cached here: every get reads the LookupTableStrings member again, so the
 * class holds no state and its properties may be read in any order. Several properties carry a
 * name that differs from the member they read; those are marked below.
 */
namespace TelmeVan
{
    /// <summary>
    /// Strings that are intended to be used as the DisplayName element of the XML-defined UI.
    /// </summary>
    public static class RoleName
    {
        public static string PrintCards
        {
            get { return LookupTableStrings.Print_Cards; }
        }

        public static string SecurityAdministrator
        {
            get { return LookupTableStrings.Security_Administrator; }
        }

        public static string MonitoringTransactions
        {
            get { return LookupTableStrings.Monitoring_Transactions; }
        }

        public static string HardwareAdministrator
        {
            get { return LookupTableStrings.Hardware_Administrator; }
        }

        public static string EditSoftwareUsers
        {
            get { return LookupTableStrings.Edit_Software_Users; }
        }

        public static string EditSoftwareGroups
        {
            get { return LookupTableStrings.Edit_Software_Groups; }
        }

        public static string EditSoftwareTimePeriods
        {
            get { return LookupTableStrings.Edit_Software_Time_Periods; }
        }

        public static string EditScreenDesigns
        {
            get { return LookupTableStrings.Edit_Screen_Designs; }
        }

        /// <summary>
        /// EditCardDesigns reads Edit_Card_Designs, distinct from EditScreenDesigns above.
        /// </summary>
        public static string EditCardDesigns
        {
            get { return LookupTableStrings.Edit_Card_Designs; }
        }

        public static string AddCardholders
        {
            get { return LookupTableStrings.Add_Cardholders; }
        }

        public static string EditCardholders
        {
            get { return LookupTableStrings.Edit_Cardholders; }
        }

        public static string DeleteCardholders
        {
            get { return LookupTableStrings.Delete_Cardholders; }
        }

        public static string DataManagement
        {
            get { return LookupTableStrings.Data_Management; }
        }

        /// <summary>
        /// Reads Backup___Restore, named as it stands with three underscores.
        /// </summary>
        public static string BackupRestore
        {
            get { return LookupTableStrings.Backup___Restore; }
        }

        public static string NavigatorSettings
        {
            get { return LookupTableStrings.Navigator_Settings; }
        }

        /// <summary>
        /// Reads the View_Reports member, not one named for reporting administration.
        /// </summary>
        public static string ReportingAdministrator
        {
            get { return LookupTableStrings.View_Reports; }
        }

        public static string FileshareAdministrator
        {
            get { return LookupTableStrings.Fileshare_Administrator; }
        }

        public static string ServicesAdministrator
        {
            get { return LookupTableStrings.Services_Administrator; }
        }

        /// <summary>
        /// EditBitmapLogic and EditBadgeLogic read separate members despite their similar names.
        /// </summary>
        public static string EditBitmapLogic
        {
            get { return LookupTableStrings.Edit_Bitmap_Logic; }
        }

        public static string EditBadgeLogic
        {
            get { return LookupTableStrings.Edit_Badge_Logic; }
        }

        /// <summary>
        /// Reads Add_Card_Stock, unrelated to AddCard further down, which reads Add_Card.
        /// </summary>
        public static string AddCardStock
        {
            get { return LookupTableStrings.Add_Card_Stock; }
        }

        /// <summary>
        /// The short name maps to the one-step acknowledge string; OneStepClear below follows the
        /// same pattern for clearing.
        /// </summary>
        public static string OneStepAck
        {
            get { return LookupTableStrings.Acknowledge_Alarms_in_One_Step; }
        }

        public static string OneStepClear
        {
            get { return LookupTableStrings.Clear_Alarms_in_One_Step; }
        }

        /// <summary>
        /// Maps to the See_Alarm_Window_On_Top string; the property name does not contain that
        /// wording.
        /// </summary>
        public static string AppComesForward
        {
            get { return LookupTableStrings.See_Alarm_Window_On_Top; }
        }

        /// <summary>
        /// The four alarm permissions from here down pair a per-alarm string with an all-alarms
        /// string: Acknowledge_Alarms and Acknowledge_All_Alarms, then Clear_Alarms and
        /// Clear_All_Alarms.
        /// </summary>
        public static string AllowedToAcknowledgeAlarms
        {
            get { return LookupTableStrings.Acknowledge_Alarms; }
        }

        public static string AllowedToAcknowledgeAllAlarms
        {
            get { return LookupTableStrings.Acknowledge_All_Alarms; }
        }

        /// <summary>
        /// Despite mentioning acknowledgements, this reads Clear_Alarms, the single-alarm clear
        /// string; the next property reads Clear_All_Alarms.
        /// </summary>
        public static string AllowedToClearAlarmAcknowledgements
        {
            get { return LookupTableStrings.Clear_Alarms; }
        }

        public static string AllowedToClearAllAlarmAcknowledgements
        {
            get { return LookupTableStrings.Clear_All_Alarms; }
        }

        public static string AllowedToAddNoteToAlarm
        {
            get { return LookupTableStrings.Add_Note_to_Alarm; }
        }

        /// <summary>
        /// Shortened name for the Transaction_Maintenance string.
        /// </summary>
        public static string TransactionMaint
        {
            get { return LookupTableStrings.Transaction_Maintenance; }
        }

        /// <summary>
        /// The five scheduling properties from here to DataImportScheduling each read a member with
        /// a different word order or stem, such as Archive_Scheduler for ArchivingScheduling and
        /// Import_Scheduler for DataImportScheduling.
        /// </summary>
        public static string BackupScheduling
        {
            get { return LookupTableStrings.Backup_Scheduler; }
        }

        public static string ArchivingScheduling
        {
            get { return LookupTableStrings.Archive_Scheduler; }
        }

        /// <summary>
        /// Reads Schedule_Reports, where the verb comes first, unlike the other scheduler members.
        /// </summary>
        public static string ReportsScheduling
        {
            get { return LookupTableStrings.Schedule_Reports; }
        }

        public static string HardwareScheduling
        {
            get { return LookupTableStrings.Hardware_Scheduler; }
        }

        public static string DataImportScheduling
        {
            get { return LookupTableStrings.Import_Scheduler; }
        }

        /// <summary>
        /// Reads Remove_Door_s__Elevator_s__from_Access_Groups; the property name drops everything
        /// after its first two words.
        /// </summary>
        public static string RemoveDoorElevator
        {
            get { return LookupTableStrings.Remove_Door_s__Elevator_s__from_Access_Groups; }
        }

        public static string DataImporter
        {
            get { return LookupTableStrings.Data_Importer; }
        }

        /// <summary>
        /// Separate from SecurityAdministrator above; each reads its own member.
        /// </summary>
        public static string SiteSecurityAdministrator
        {
            get { return LookupTableStrings.Site_Security_Administrator; }
        }

        public static string PluginManagement
        {
            get { return LookupTableStrings.Plugin_Management; }
        }

        public static string AllowMobileClientAccess
        {
            get { return LookupTableStrings.Allow_Mobile_Client_Access; }
        }

        public static string ManageMobileDevices
        {
            get { return LookupTableStrings.Manage_Mobile_Devices; }
        }

        /// <summary>
        /// Named Use but reads View_Last_Access_Granted.
        /// </summary>
        public static string UseLastAccessGranted
        {
            get { return LookupTableStrings.View_Last_Access_Granted; }
        }

        public static string ViewUnprotectedPinNumbers
        {
            get { return LookupTableStrings.View_Unprotected_PIN_Numbers; }
        }

        /// <summary>
        /// Reads Modify_settings_in_Tools_Options, whose casing differs from the other members.
        /// </summary>
        public static string ToolsOptions
        {
            get { return LookupTableStrings.Modify_settings_in_Tools_Options; }
        }

        public static string BlockAdd
        {
            get { return LookupTableStrings.Block_Add; }
        }

        public static string ImageUtility
        {
            get { return LookupTableStrings.Image_Utility; }
        }

        public static string DownloadControllers
        {
            get { return LookupTableStrings.Download_Controllers; }
        }

        /// <summary>
        /// AddHardware, EditHardware and DeleteHardware read three distinct members, none shared
        /// with HardwareAdministrator.
        /// </summary>
        public static string AddHardware
        {
            get { return LookupTableStrings.Add_Hardware; }
        }

        public static string EditHardware
        {
            get { return LookupTableStrings.Edit_Hardware; }
        }

        public static string DeleteHardware
        {
            get { return LookupTableStrings.Delete_Hardware; }
        }

        /// <summary>
        /// Reads Allow_Alarm_Acknowledge_Window_To_Close; the property shortens Acknowledge to Ack
        /// and reorders the words.
        /// </summary>
        public static string AllowToCloseAlarmAckWindow
        {
            get { return LookupTableStrings.Allow_Alarm_Acknowledge_Window_To_Close; }
        }

        /// <summary>
        /// The per-card trio here reads Add_Card, Edit_Card and Delete_Card, distinct from the
        /// cardholder members read by AddCardholders and its neighbours.
        /// </summary>
        public static string AddCard
        {
            get { return LookupTableStrings.Add_Card; }
        }

        public static string EditCard
        {
            get { return LookupTableStrings.Edit_Card; }
        }

        public static string DeleteCard
        {
            get { return LookupTableStrings.Delete_Card; }
        }

        /// <summary>
        /// Reads Allow_View_Dashboard; the Allow prefix is dropped from the property name.
        /// </summary>
        public static string ViewDashboard
        {
            get { return LookupTableStrings.Allow_View_Dashboard; }
        }

        public static string DisableControllerPolling
        {
            get { return LookupTableStrings.Disable_Controller_Polling; }
        }

        /// <summary>
        /// ResidentManagerDeviceAdministrator and ResidentManagerMobile, below, read two distinct
        /// Resident_Manager members.
        /// </summary>
        public static string ResidentManagerDeviceAdministrator
        {
            get { return LookupTableStrings.Resident_Manager_Device_Administrator; }
        }

        public static string Lockdown
        {
            get { return LookupTableStrings.Lockdown; }
        }

        public static string ResidentManagerMobile
        {
            get { return LookupTableStrings.Resident_Manager_Mobile; }
        }

        /// <summary>
        /// Last entry; Badge_Type_Configuration is read here and by no other property.
        /// </summary>
        public static string BadgeTypeConfiguration
        {
            get { return LookupTableStrings.Badge_Type_Configuration; }
        }
    }
}
