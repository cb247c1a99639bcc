/*
 * Names the table, the stored procedure ID_Command_012, its @SCP_ID parameter and the column names
 * that go with them, covering site, channel, computer, port, timeout and modem fields.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_012
{
    public const string TableMERC_CMD_CHANNEL = "MERC_CMD_CHANNEL";
    public const string SPCommandCreateChannel = "ID_Command_012";
    public const string SPParamSCPID = "@SCP_ID";
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnComputerName = "ComputerName";
    public const string ColumnCommTypeID = "CommType_ID";
    public const string ColumnRTSModeID = "RTSMode_ID";
    public const string ColumnBaudRateID = "BaudRate_ID";
    public const string ColumnPortNumber = "PortNumber";
    public const string ColumnSCPReplyTimeout = "SCPReplyTimeout";
    public const string ColumnTCPRetryConnectInterval = "TCPRetryConnectInterval";
    public const string ColumnModemName = "ModemName";
}
