/*
 * Holds the stored procedure name ID_Command_112, its @SCP_ID parameter and the column names for
 * the reader records it handles, including keypad and LED mode IDs and a block of OSDP settings.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_112
{
    public const string SPCommandCardReaderConfiguration = "ID_Command_112";
    public const string SPParamSCPID = "@SCP_ID";
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnSIOID = "SIO_ID";
    public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";
    public const string ColumnReaderID = "Reader_ID";
    public const string ColumnMercuryReaderIndex = "Mercury_Reader_Index";
    public const string ColumnKeypadModeID = "KeypadMode_ID";
    public const string ColumnLEDDriveModeID = "LEDDriveMode_ID";
    /// <summary>
    /// The four OSDP_ columns are grouped together: baud rate, address, secure mode and tracing.
    /// </summary>
    public const string ColumnOsdpBaudRate = "OSDP_BaudRate";
    public const string ColumnOsdpAddress = "OSDP_Address";
    public const string ColumnOsdpSecureMode = "OSDP_SecureMode";
    public const string ColumnOsdpTracing = "OSDP_Tracing";
    /// <summary>
    /// The value "CardDataFormatFlags" differs from __Cmd_115.ColumnCardDataFormatFlag, which holds
    /// "CDFormatFlag", despite the similar member names.
    /// </summary>
    public const string ColumnCardDataFormatFlags = "CardDataFormatFlags";
    public const string ColumnComputerName = "ComputerName";
}
