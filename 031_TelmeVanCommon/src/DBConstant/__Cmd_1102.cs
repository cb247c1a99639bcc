/*
 * Holds the string names used to read card-format settings through a stored procedure: the
 * procedure name, its one parameter name and the names of the result columns. All members are
 * const, so C# copies each value into every assembly that references it at compile time, and a
 * changed value reaches those callers only after they are rebuilt.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command For Card Formats
    /// </summary>
    public class __Cmd_1102
    {
        public const string SPCommandCardFormats = "ID_Command_1102";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSiteID = "SITE_ID";
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnComputerName = "ComputerName";
        public const string ColumnCardFormatID = "CardFormat_ID";
        public const string ColumnMercuryCardFormatIndex = "Mercury_CardFormat_Index";
        public const string ColumnFacilityCode = "FacilityCode";
        public const string ColumnCardholderIDOffset = "CardholderIDOffset";
        public const string ColumnFunctionID = "Function_ID";
        /// <summary>
        /// Value8 through Value19 are twelve numbered column names, and each string must match its
        /// result column exactly, number included.
        /// </summary>
        public const string ColumnValue8 = "Value8";
        public const string ColumnValue9 = "Value9";
        public const string ColumnValue10 = "Value10";
        public const string ColumnValue11 = "Value11";
        public const string ColumnValue12 = "Value12";
        public const string ColumnValue13 = "Value13";
        public const string ColumnValue14 = "Value14";
        public const string ColumnValue15 = "Value15";
        public const string ColumnValue16 = "Value16";
        public const string ColumnValue17 = "Value17";
        public const string ColumnValue18 = "Value18";
        public const string ColumnValue19 = "Value19";
    }
}
