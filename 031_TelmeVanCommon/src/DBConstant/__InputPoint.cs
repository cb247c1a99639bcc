/*
 * Holds the table, procedure, parameter and column names for input points, including a procedure
 * that reads available points.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __InputPoint
    {
        public const string TableInputPoint = "InputPoint";

        public const string SPCreateInput = "ID_InputCreate";
        public const string SPReadInput = "ID_InputRead";
        public const string SPUpdateInput = "ID_InputUpdate";
        public const string SPDeleteInput = "ID_InputDelete";
        public const string SPReadAvailablePoints = "ID_AvailablePointRead";

        public const string SPParamInputID = "@Input_ID";
        public const string SPParamSIOID = "@SIO_ID";
        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamMercuryInputIndex = "@Mercury_Input_Index";
        public const string SPParamICVTID = "@ICVT_ID";
        public const string SPParamDebounce = "@Debounce";
        public const string SPParamHoldTime = "@Hold_Time";
        public const string SPParamMode = "@Mode";
        public const string SPParamCurID = "@Cur_ID";
        public const string SPParamIncludePim = "@IncludePim";
        public const string SPParamIncludeGateway = "@IncludeGateway";
        public const string SPParamIncludeAperio = "@IncludeAperio";

        /// <summary>
        /// Input_ID is the same string that __MonitorPoint and __ElevatorFloors use for their input
        /// column.
        /// </summary>
        public const string ColumnInputID = "Input_ID";
        public const string ColumnSIOID = "SIO_ID";
        public const string ColumnSIOTypeID = "SIOType_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnMercuryInputIndex = "Mercury_Input_Index";
        public const string ColumnICVTID = "ICVT_ID";
        public const string ColumnDebounce = "Debounce";
        public const string ColumnHoldTime = "Hold_Time";
    }
}
