namespace TelmeVan.Common.DBConstant;

/// <summary>
/// Class that holds the constants for stored procedure ID_Command_013.
/// </summary>
public class __Cmd_013
{
    /// <summary>
    /// A string literal containing the name of the table
    /// </summary>
    public const string TableMERC_CMD_NEWSCP = "MERC_CMD_NEWSCP";
    /// <summary>
    /// The procedure name follows the ID_Command_NNN pattern, with the number matching the class
    /// name.
    /// </summary>
    public const string SPCommandCreateSCP = "ID_Command_013";
    /// <summary>
    /// A string literal containing the name of the @SCP_ID parameter used in the stored procedure.
    /// </summary>
    public const string SPParamSCPID = "@SCP_ID";
    /// <summary>
    /// SITE_ID, Channel_ID and SCP_ID together identify the controller. The same names are used in
    /// the other command classes, so renaming one means changing all of them.
    /// </summary>
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnComputerName = "ComputerName";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnSCPTypeID = "SCPType_ID";
    public const string ColumnTimeZoneRegionId = "TimeZoneRegionId";
    public const string ColumnPollDelay = "PollDelay";
    public const string ColumnPhysicalAddress = "PhysicalAddress";
    public const string ColumnRetryCount = "RetryCount";
    public const string ColumnCommString = "CommString";
    /// <summary>
    /// PswdString holds the name of a column only; the value is read from the result set.
    /// </summary>
    public const string ColumnPswdString = "PswdString";
    public const string ColumnOfflineTime = "OfflineTime";
    /// <summary>
    /// These AltPort columns mirror the main port settings above them (retry count, poll delay and
    /// comm string), so keep the two sets in step.
    /// </summary>
    public const string ColumnAltPortNumber = "AltPortNumber";
    public const string ColumnAltPortEnable = "AltPortEnable";
    public const string ColumnAltPortCommAccess = "AltPortCommAccess";
    public const string ColumnAltPortRetryCount = "AltPortRetryCount";
    public const string ColumnAltPortPollDelay = "AltPortPollDelay";
    public const string ColumnAltPortCommString = "AltPortCommString";
    public const string ColumnMSPPort = "MSPPort";
    public const string ColumnSIODriver = "SIODriver";
    public const string ColumnMSPReplyTimeout = "MSPReplyTimeout";
    public const string ColumnMSPBaudRate = "MSPBaudRate";
    public const string ColumnCommTypeID = "CommType_ID";
}
