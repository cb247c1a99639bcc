/*
 * Holds the stored procedure name ID_Command_108, its @SCP_ID parameter and its column names.
 * Besides the site, channel, computer and timeout columns, it defines a set of yes/no-style port
 * flags.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_108
{
    public const string SPCommandMSP1Configuration = "ID_Command_108";
    public const string SPParamSCPID = "@SCP_ID";
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnSCPTypeID = "SCPType_ID";
    public const string ColumnMSPReplyTimeout = "MSPReplyTimeout";
    public const string ColumnMSPBaudRate = "MSPBaudRate";
    public const string ColumnComputerName = "ComputerName";
    public const string ColumnIsDownstreamEnabled = "IsDownstreamEnabled";
    /// <summary>
    /// The port flags come in pairs, one column for port 1 and one for port 2, across three kinds:
    /// PimOrGateway, NineThousand and WiQGateway. That gives six columns in all.
    /// </summary>
    public const string ColumnIsPort1PIMOrGateway = "IsPort1PimOrGateway";
    public const string ColumnIsPort2PIMOrGateway = "IsPort2PimOrGateway";
    public const string ColumnIsPort1NineThousand = "IsPort1NineThousand";
    public const string ColumnIsPort2NineThousand = "IsPort2NineThousand";
    public const string ColumnIsPort1WiQGateway = "IsPort1WiQGateway";
    public const string ColumnIsPort2WiQGateway = "IsPort2WiQGateway";
}
