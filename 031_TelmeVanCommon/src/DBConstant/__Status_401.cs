/*
 * Names the SCP ID report status procedure and the SCPReplyIDReport table, along with one
 * parameter, six column names shared with the other status classes, and a set of Prop names for
 * the reported values.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command For Id_Scp_Report Stored Procedure
    /// </summary>
    public class __Status_401
    {
        public const string TableSCPReplyIDReport = "SCPReplyIDReport";

        /// <summary>
        /// The procedure name follows the pattern of the other status classes: ID_Status_ followed
        /// by the number in the class name.
        /// </summary>
        public const string SPScpIdReportStatus = "ID_Status_401";
        public const string SPParamScpId = "@SCP_ID";

        /// <summary>
        /// These six column names have the same values as those in __Status_4xx and in each
        /// __Status_40x class.
        /// </summary>
        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnName = "Name";
        /// <summary>
        /// PropSCP_ID holds SCP_ID, the same string as ColumnScpId, but the Prop names form a
        /// separate group from the Column names even where their values match.
        /// </summary>
        public const string PropSCP_ID = "SCP_ID";
        public const string PropDeviceID = "DeviceID";
        public const string PropDeviceVersion = "DeviceVersion";
        public const string PropSoftwareRevisionMajor = "SoftwareRevisionMajor";
        public const string PropSoftwareRevisionMinor = "SoftwareRevisionMinor";
        public const string PropSerialNumber = "SerialNumber";
        public const string PropRAMSize = "RAMSize";
        public const string PropRAMFreeSpace = "RAMFreeSpace";
        public const string PropPanelClock = "PanelClock";
        public const string PropLocalClock = "LocalClock";
        /// <summary>
        /// Size and count names come in pairs, for cards, assets, Biometric1 and Biometric2.
        /// </summary>
        public const string PropCardDatabaseSize = "CardDatabaseSize";
        public const string PropCardCount = "CardCount";
        public const string PropDIPSwitchPowerup = "DIPSwitchPowerup";
        public const string PropDIPSwitchCurrent = "DIPSwitchCurrent";
        public const string PropReportedPanelID = "ReportedPanelID";
        public const string PropFirmwareAdvisory = "FirmwareAdvisory";
        /// <summary>
        /// Each of the two SCP input states has its own name.
        /// </summary>
        public const string PropSCPInput1State = "SCPInput1State";
        public const string PropSCPInput2State = "SCPInput2State";
        public const string PropAssetDatabaseSize = "AssetDatabaseSize";
        public const string PropAssetCount = "AssetCount";
        public const string PropBiometric1DatabaseSize = "Biometric1DatabaseSize";
        public const string PropBiometric1Count = "Biometric1Count";
        public const string PropBiometric2DatabaseSize = "Biometric2DatabaseSize";
        public const string PropBiometric2Count = "Biometric2Count";
        public const string PropReportIsReliable = "ReportIsReliable";

    }
}
