/*
 * Gives the panel collection its own names for the columns of the panel read procedure's rows and
 * for that procedure's parameters. Each name is a const whose value is the matching __SCP
 * constant, so reading a row by either name reaches the same column. Being const, each value is
 * fixed into the code that uses it when that code is compiled.
 */
using TelmeVan.Common.DBConstant;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The columns of ID_SCPRead's rows under the names the panel collection reads them by; the
    /// values are the column names of __SCP.
    /// </summary>
    public static class AccessDBColumn
    {
        public const string AccessDBColumnScpId = __SCP.ColumnSCPID;
        public const string AccessDBColumnSchScpTypeId = __SCP.ColumnSCPTypeID;
        public const string AccessDBColumnChannelId = __SCP.ColumnChannelID;
        public const string AccessDBColumnSiteId = __SCP.ColumnSiteID;
        public const string AccessDBColumnTimeZoneRegionId = __SCP.ColumnTimeZoneRegionId;
        public const string AccessDBColumnPollDelay = __SCP.ColumnPollDelay;
        public const string AccessDBColumnPhysicalAddress = __SCP.ColumnPhysicalAddress;
        public const string AccessDBColumnRetryCount = __SCP.ColumnRetryCount;
        /// <summary>
        /// The communication location is read from __SCP's ColumnCommString and the extended
        /// location from ColumnPswdString. Only the right-hand constant picks the column, so
        /// renaming an alias here changes no column read.
        /// </summary>
        public const string AccessDBColumnCommunicationLocation = __SCP.ColumnCommString;
        public const string AccessDBColumnExtendedCommunicationLocation = __SCP.ColumnPswdString;
        public const string AccessDBColumnOfflineTime = __SCP.ColumnOfflineTime;
        /// <summary>
        /// The alternate modem settings all come from __SCP's AltPort columns, including the
        /// location, which is read from ColumnAltPortCommString.
        /// </summary>
        public const string AccessDBColumnAltModemPortNumber = __SCP.ColumnAltPortNumber;
        public const string AccessDBColumnAltModemPortEnable = __SCP.ColumnAltPortEnable;
        public const string AccessDBColumnAltModemCommAccess = __SCP.ColumnAltPortCommAccess;
        public const string AccessDBColumnAltModemRetryCount = __SCP.ColumnAltPortRetryCount;
        public const string AccessDBColumnAltModemPollDelay = __SCP.ColumnAltPortPollDelay;
        public const string AccessDBColumnAltModemLocation = __SCP.ColumnAltPortCommString;
        /// <summary>
        /// The SIO COM1 location, reply timeout and baud rate come from __SCP's MSP columns; of the
        /// SIO settings, only the driver has an SIO column.
        /// </summary>
        public const string AccessDBColumnSioCom1Location = __SCP.ColumnMSPPort;
        public const string AccessDBColumnSioDriver = __SCP.ColumnSIODriver;
        public const string AccessDBColumnSioReplyTimeout = __SCP.ColumnMSPReplyTimeout;
        public const string AccessDBColumnSioBaudRate = __SCP.ColumnMSPBaudRate;
        public const string AccessDBColumnCardDatabaseId = __SCP.ColumnCardDatabaseID;
        public const string AccessDBColumnMemoryId = __SCP.ColumnMemoryID;
        /// <summary>
        /// The controller transaction limit is __SCP's ColumnTransactionLimit under a longer name.
        /// </summary>
        public const string AccessDBColumnControllerTransactionLimit = __SCP.ColumnTransactionLimit;
        public const string AccessDBColumnRedundantChannelId = __SCP.ColumnRedundantChannelID;
        public const string AccessDBColumnIsDownstreamEnabled = __SCP.ColumnIsDownstreamEnabled;
        public const string AccessDBColumnAddressingMode = __SCP.ColumnAddressingMode;
        public const string AccessDBColumnIsPolling = __SCP.ColumnIsPolling;
        public const string AccessDBColumnOverwatchEnabled = __SCP.ColumnOverwatchEnabled;
        public const string AccessDBColumnOverwatchUsername = __SCP.ColumnOverwatchUsername;
        public const string AccessDBColumnOverwatchPassword = __SCP.ColumnOverwatchPassword;
        public const string AccessDBColumnOverwatchPasswordVector = __SCP.ColumnOverwatchPasswordVector;
        public const string AccessDBColumnOverwatchMqttPort = __SCP.ColumnOverwatchMqttPort;
    }

    /// <summary>The panel read procedure and its parameters under the names the panel collection uses (__SCP's).</summary>
    public static class AccessStoredProcedure
    {
        /// <summary>
        /// The read procedure has these three parameters named here. Each alias has the same value
        /// as __SCP's parameter name, so parameters built from these names match the ones __SCP
        /// declares.
        /// </summary>
        public const string AccessSPSCPRead = __SCP.SPReadSCP;
        public const string AccessSPParameterScpId = __SCP.SPParamSCPID;
        public const string AccessSPParameterChannelId = __SCP.SPParamChannelID;
        public const string AccessSPParameterSiteId = __SCP.SPParamSiteID;
    }
}
