/*
 * Holds the stored procedure name ID_Command_115, its @SCP_ID parameter and the longest column
 * list among the command classes. The columns cover reader, strike, door, REX and alternate reader
 * indexes, followed by timing, mode, anti-passback, flag and mask columns. It also holds the only
 * int constants among these command classes.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_115
{
    /// <summary>
    /// ELEV_TYPE_1 and ELEV_TYPE_2 are ints, not strings, with the values 4 and 5 written in hex.
    /// Nothing else in this class uses them.
    /// </summary>
    public const int ELEV_TYPE_1 = 0x04;
    public const int ELEV_TYPE_2 = 0x05;
    public const string SPCommandACRConfiguration = "ID_Command_115";
    public const string SPParamSCPID = "@SCP_ID";
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnMercuryACRIndex = "Mercury_ACR_Index";
    public const string ColumnReaderCfgID = "Reader_Cfg_ID";
    public const string ColumnMercuryPairACRIndex = "Mercury_Pair_ACR_Index";
    public const string ColumnElevAccessLevelStandardOverride = "ElevAccessLevelStandardOverride";
    /// <summary>
    /// Most point references here come as an index column followed by a matching SIO index column.
    /// Reader, strike, door, REX0, REX1 and alternate reader each have such a pair.
    /// </summary>
    public const string ColumnMercuryReaderIndex = "Mercury_Reader_Index";
    public const string ColumnMercuryReaderSIOIndex = "Mercury_Reader_SIO_Index";
    public const string ColumnMercuryStrikeIndex = "Mercury_Strike_Index";
    public const string ColumnMercuryStrikeSIOIndex = "Mercury_Strike_SIO_Index";
    public const string ColumnStrikeMinTime = "Strike_Min_Time";
    public const string ColumnStrikeMaxTime = "Strike_Max_Time";
    public const string ColumnStrikeModeID = "StrikeMode_ID";
    public const string ColumnMercuryDoorInputIndex = "Mercury_Door_Input_Index";
    public const string ColumnMercuryDoorSIOIndex = "Mercury_Door_SIO_Index";
    public const string ColumnDoorHoldOpenTime = "Door_Hold_Open_Time";
    public const string ColumnMercuryREX0InputIndex = "Mercury_REX0_Input_Index";
    public const string ColumnMercuryREX0SIOIndex = "Mercury_REX0_SIO_Index";
    public const string ColumnMercuryREX1InputIndex = "Mercury_REX1_Input_Index";
    public const string ColumnMercuryREX1SIOIndex = "Mercury_REX1_SIO_Index";
    public const string ColumnMercuryAltReaderIndex = "Mercury_Alt_Reader_Index";
    public const string ColumnMercuryAltReaderSIOIndex = "Mercury_Alt_Reader_SIO_Index";
    public const string ColumnAltReaderCfgID = "Alt_Reader_Cfg_ID";
    /// <summary>
    /// The value is "CDFormatFlag", not "CardDataFormatFlags" as in __Cmd_112, so the two constants
    /// cannot be swapped.
    /// </summary>
    public const string ColumnCardDataFormatFlag = "CDFormatFlag";
    public const string ColumnAntiPassbackModeID = "Anti_Passback_Mode_ID";
    public const string ColumnMercuryAntipassbackInIndex = "Mercury_Antipassback_In_Index";
    public const string ColumnMercuryAntipassbackToIndex = "Mercury_Antipassback_To_Index";
    public const string ColumnAcrControlFlags = "AcrControlFlags";
    public const string ColumnOfflineModeID = "Offline_Mode_ID";
    public const string ColumnDefaultModeID = "Default_Mode_ID";
    public const string ColumnLEDModeID = "LEDMode_ID";
    public const string ColumnPreHeldOpenAlarm = "Pre_Held_Open_Alarm";
    public const string ColumnAntiPassbackDelay = "Anti_Passback_Delay";
    public const string ColumnADADoorStrikeTime = "ADA_Door_Strike_Time";
    public const string ColumnADADoorHoldOpenTime = "ADA_Door_Hold_Open_Time";
    /// <summary>
    /// The mask is stored in two columns, RexTimeZoneMask and RexTimeZoneMaskLast.
    /// </summary>
    public const string ColumnRexTimeZoneMask = "RexTimeZoneMask";
    public const string ColumnRexTimeZoneMaskLast = "RexTimeZoneMaskLast";
    public const string ColumnComputerName = "ComputerName";
    public const string ColumnReaderFlags = "ReaderFlags";
    public const string ColumnExtFeatureType = "ExtFeatureType";
    public const string ColumnStrikeFollowerPulse = "StrikeFollowerPulse";
    public const string ColumnStrikeFollowerDelay = "StrikeFollowerDelay";
}
