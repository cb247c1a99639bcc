/*
 * Holds the stored procedure name ID_Command_111, its @SCP_ID parameter and the column names for
 * the output records it handles, ending with a relay mode ID.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_111
{
    public const string SPCommandOutputPointConfiguration = "ID_Command_111";
    public const string SPParamSCPID = "@SCP_ID"; 
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnSIOID = "SIO_ID";
    public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";
    public const string ColumnOutputID = "Output_ID";
    /// <summary>
    /// The value spells "OutPut" with a capital P, unlike the member name. __Cmd_114 uses this
    /// exact spelling as well.
    /// </summary>
    public const string ColumnMercuryOutputIndex = "Mercury_OutPut_Index";
    public const string ColumnRelayModeID = "RelayMode_ID";
    public const string ColumnComputerName = "ComputerName";
}
