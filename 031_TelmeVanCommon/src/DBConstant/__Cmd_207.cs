/*
 * String constants for attaching an SCP to a channel: a table name, a procedure name with its
 * @SCP_ID parameter, and the column names.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Attach SCP to Channel
    /// </summary>
    public class __Cmd_207
    {
        public const string TableMERC_CMD_ATTACHSCP = "MERC_CMD_ATTACHSCP";

        public const string SPCommandAttachSCPToChannel = "ID_Command_207";
        public const string SPParamSCPID = "@SCP_ID";

        /// <summary>
        /// ColumnSITEID is spelled in capitals, unlike ColumnSiteID in other classes, but it holds
        /// the same SITE_ID value.
        /// </summary>
        public const string ColumnSITEID = "SITE_ID";
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnIsPolling = "IsPolling";
        public const string ColumnAltPortNumber = "AltPortNumber";
        public const string ColumnComputerName = "ComputerName";
        public const string ColumnIsRedundant = "IsRedundant";
        public const string ColumnPortNumber = "PortNumber";
    }
}
