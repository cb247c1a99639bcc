/*
 * Holds the stored procedure name ID_Command_114, its @SCP_ID parameter and the column names that
 * link an output to a control point, with its index and default pulse.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_114
{
    public const string SPCommandControlPointConfiguration = "ID_Command_114";
    public const string SPParamSCPID = "@SCP_ID"; 
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnSIOID = "SIO_ID";
    public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";
    public const string ColumnOutputID = "Output_ID";
    /// <summary>
    /// This column shares the "Mercury_OutPut_Index" spelling with __Cmd_111.
    /// </summary>
    public const string ColumnMercuryOutputIndex = "Mercury_OutPut_Index";
    public const string ColumnControlPointID = "ControlPoint_ID";
    public const string ColumnMercuryControlPointIndex = "Mercury_ControlPoint_Index";
    public const string ColumnDefaultPulse = "DefaultPulse";
    public const string ColumnComputerName = "ComputerName";
}
