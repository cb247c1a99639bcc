/*
 * Constants for the control-point control procedure, which takes the @ControlPoint_ID parameter,
 * and for the SIO, output and control-point columns it returns.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command For Control Point Control
    /// </summary>
    public class __Cmd_307
    {
        public const string SPCommandControlPointControl = "ID_Command_307";
        public const string SPParamControlPointID = "@ControlPoint_ID";

        public const string ColumnSiteID = "SITE_ID";
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnSIOID = "SIO_ID";
        public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";
        public const string ColumnOutputID = "Output_ID";
        /// <summary>
        /// The value spells OutPut with a capital P, and the string must stay exactly as the column
        /// is named, whatever the casing of the identifier.
        /// </summary>
        public const string ColumnMercuryOutputIndex = "Mercury_OutPut_Index";
        public const string ColumnControlPointID = "ControlPoint_ID";
        public const string ColumnMercuryControlPointIndex = "Mercury_ControlPoint_Index";
        public const string ColumnDefaultPulse = "DefaultPulse";
        public const string ColumnComputerName = "ComputerName";
    }
}
