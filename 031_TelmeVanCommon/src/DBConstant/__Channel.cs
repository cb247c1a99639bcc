/*
 * Names the Channel table, its create, read, update and delete procedures, and eleven parameters
 * with eleven matching columns. Each parameter is its column name with @ in front. When a name
 * changes, update both regions together. All values are const strings compiled into callers.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Channel
    {
        #region Retrieve Data
        public const string TableChannel = "Channel";
        public const string SPCreateChannel = "ID_ChannelCreate";
        public const string SPReadChannel = "ID_ChannelRead";
        public const string SPUpdateChannel = "ID_ChannelUpdate";
        public const string SPDeleteChannel = "ID_ChannelDelete";
        #region Parameter
        public const string SPParamChannelID = "@Channel_ID";
        /// <summary>
        /// The site ID keeps the upper-case SITE_ID in both the parameter and the column, unlike
        /// the mixed-case names around it, so copy it exactly.
        /// </summary>
        public const string SPParamSiteID = "@SITE_ID";
        public const string SPParamCommTypeID = "@CommType_ID";
        public const string SPParamRTSModeID = "@RTSMode_ID";
        public const string SPParamBaudRateID = "@BaudRate_ID";
        public const string SPParamPortNumber = "@PortNumber";
        public const string SPParamSCPReplyTimeout = "@SCPReplyTimeout";
        public const string SPParamTCPRetryConnectInterval = "@TCPRetryConnectInterval";
        public const string SPParamModemName = "@ModemName";
        public const string SPParamComputerName = "@ComputerName";
        public const string SPParamIsRedundant = "@IsRedundant";
        #endregion
        #region Column Names
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnSiteID = "SITE_ID";
        public const string ColumnCommTypeID = "CommType_ID";
        public const string ColumnRTSModeID = "RTSMode_ID";
        public const string ColumnBaudRateID = "BaudRate_ID";
        public const string ColumnPortNumber = "PortNumber";
        public const string ColumnSCPReplyTimeout = "SCPReplyTimeout";
        public const string ColumnTCPRetryConnectInterval = "TCPRetryConnectInterval";
        public const string ColumnModemName = "ModemName";
        public const string ColumnComputerName = "ComputerName";
        public const string ColumnIsRedundant = "IsRedundant";

        #endregion
        #endregion
    }
}
