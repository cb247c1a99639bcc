namespace TelmeVan.Common.DBConstant
{
    public class __AccessControlReader
    {
        #region AccessControlReader Queries
        ///<summary>
        ///AccessControlReader table name constant.
        ///</summary>
        public const string TableACR = "AccessControlReader";
        ///<summary>
        ///AccessControlReader SPCreate stored procedure name constant.
        ///</summary>
        public const string SPCreateACR = "ID_ACRCreate";
        ///<summary>
        ///AccessControlReader SPRead stored procedure name constant.
        ///</summary>
        public const string SPReadACR = "ID_ACRRead";
        ///<summary>
        ///AccessControlReader SPUpdate stored procedure name constant.
        ///</summary>
        public const string SPUpdateACR = "ID_ACRUpdate";
        ///<summary>
        ///AccessControlReader SPDelete stored procedure name constant.
        ///</summary>
        public const string SPDeleteACR = "ID_ACRDelete";
        ///<summary>
        ///AccessControlReader SPReadAvailableACR stored procedure name constant.
        ///</summary>
        public const string SPReadAvailableACR = "ID_AvailableACRLookup";
        ///<summary>
        ///AccessControlReader SPLookupACR stored procedure name constant.
        ///</summary>
        public const string SPLookupACR = "ID_ACRLookup";
        ///<summary>
        ///AccessControlReader SPUpdateACRCardDataFormatFlag stored procedure name constant.
        ///</summary>
        public const string SPUpdateACRCardDataFormatFlag = "ID_ACRUpdateCardDataFormatFlag";
        ///<summary>
        ///AccessControlReader SPReadDoor stored procedure name constant.
        ///</summary>
        public const string SPReadDoor = "ID_ACRDoorRead";
        ///<summary>
        ///AccessControlReader SPReadElevator stored procedure name constant.
        ///</summary>
        public const string SPReadElevator = "ID_ACRElevatorRead";
        ///<summary>
        ///AccessControlReader SPReadRalvariaReader stored procedure name constant.
        ///</summary>
        public const string SPReadRalvariaReader = "ID_ACRRalvariaReaderRead";
        /// <summary>
        /// READ the Countable Area enforced by this ACR.
        /// </summary>
        /// <remarks>12.30.2009: Added to support ACRs defining the Area they enforce.</remarks>
        public const string SPReadAcrAccessArea = "ID_AcrAccessAreaRead";
        ///<summary>
        ///SPCreateACR parameter ACR_ID constant.
        ///</summary>
        public const string SPParamACRID = "@ACR_ID";
        ///<summary>
        ///SPCreateACR parameter SCP_ID constant.
        ///</summary>
        public const string SPParamSCPID = "@SCP_ID";
        ///<summary>
        ///SPCreateACR parameter Mercury_ACR_Index constant.
        ///</summary>
        public const string SPParamMercuryACRIndex = "@Mercury_ACR_Index";
        ///<summary>
        ///SPCreateACR parameter Reader_Cfg_ID constant.
        ///</summary>
        public const string SPParamReaderCfgID = "@Reader_Cfg_ID";
        ///<summary>
        ///SPCreateACR parameter Pair_ACR_ID constant.
        ///</summary>
        public const string SPParamPairACRID = "@Pair_ACR_ID";
        ///<summary>
        ///SPCreateACR parameter Reader_SIO_ID constant.
        ///</summary>
        public const string SPParamReaderSIOID = "@Reader_SIO_ID";
        ///<summary>
        ///SPCreateACR parameter Reader_Reader_ID constant.
        ///</summary>
        public const string SPParamReaderReaderID = "@Reader_Reader_ID";
        ///<summary>
        ///SPCreateACR parameter Strike_SIO_ID constant.
        ///</summary>
        public const string SPParamStrikeSIOID = "@Strike_SIO_ID";
        ///<summary>
        ///SPCreateACR parameter Strike_Output_ID constant.
        ///</summary>
        public const string SPParamStrikeOutputID = "@Strike_Output_ID";
        ///<summary>
        ///SPCreateACR parameter Strike_Min_Time constant.
        ///</summary>
        public const string SPParamStrikeMinTime = "@Strike_Min_Time";
        ///<summary>
        ///SPCreateACR parameter Strike_Max_Time constant.
        ///</summary>
        public const string SPParamStrikeMaxTime = "@Strike_Max_Time";
        ///<summary>
        ///SPCreateACR parameter StrikeMode_ID constant.
        ///</summary>
        public const string SPParamStrikeModeID = "@StrikeMode_ID";
        ///<summary>
        ///SPCreateACR parameter Door_SIO_ID constant.
        ///</summary>
        public const string SPParamDoorSIOID = "@Door_SIO_ID";
        ///<summary>
        ///SPCreateACR parameter Door_Input_ID constant.
        ///</summary>
        public const string SPParamDoorInputID = "@Door_Input_ID";
        ///<summary>
        ///SPCreateACR parameter Door_Hold_Open_Time constant.
        ///</summary>
        public const string SPParamDoorHoldOpenTime = "@Door_Hold_Open_Time";
        ///<summary>
        ///SPCreateACR parameter REX0_SIO_ID constant.
        ///</summary>
        public const string SPParamREX0SIOID = "@REX0_SIO_ID";
        ///<summary>
        ///SPCreateACR parameter REX0_Input_ID constant.
        ///</summary>
        public const string SPParamREX0InputID = "@REX0_Input_ID";
        ///<summary>
        ///SPCreateACR parameter REX1_SIO_ID constant.
        ///</summary>
        public const string SPParamREX1SIOID = "@REX1_SIO_ID";
        ///<summary>
        ///SPCreateACR parameter REX1_Input_ID constant.
        ///</summary>
        public const string SPParamREX1InputID = "@REX1_Input_ID";
        ///<summary>
        ///SPCreateACR parameter Alt_Reader_SIO_ID constant.
        ///</summary>
        public const string SPParamAltReaderSIOID = "@Alt_Reader_SIO_ID";
        ///<summary>
        ///SPCreateACR parameter Alt_Reader_Reader_ID constant.
        ///</summary>
        public const string SPParamAltReaderReaderID = "@Alt_Reader_Reader_ID";
        ///<summary>
        ///SPCreateACR parameter Alt_Reader_Cfg_ID constant.
        ///</summary>
        public const string SPParamAltReaderCfgID = "@Alt_Reader_Cfg_ID";
        ///<summary>
        ///SPCreateACR parameter CDFormatFlag constant.
        ///</summary>
        public const string SPParamCardDataFormatFlag = "@CDFormatFlag";
        ///<summary>
        ///SPCreateACR parameter Anti_Passback_Mode_ID constant.
        ///</summary>
        public const string SPParamAntiPassbackModeID = "@Anti_Passback_Mode_ID";
        ///<summary>
        ///SPCreateACR parameter Anti_Passback_Area_In_ID constant.
        ///</summary>
        public const string SPParamAntiPassbackAreaInID = "@Anti_Passback_Area_In_ID";
        ///<summary>
        ///SPCreateACR parameter Anti_Passback_Area_to_ID constant.
        ///</summary>
        public const string SPParamAntiPassbackAreatoID = "@Anti_Passback_Area_to_ID";
        ///<summary>
        ///SPCreateACR parameter AcrControlFlags constant.
        ///</summary>
        public const string SPParamAcrControlFlags = "@AcrControlFlags";
        ///<summary>
        ///SPCreateACR parameter Offline_Mode_ID constant.
        ///</summary>
        public const string SPParamOfflineModeID = "@Offline_Mode_ID";
        ///<summary>
        ///SPCreateACR parameter Default_Mode_ID constant.
        ///</summary>
        public const string SPParamDefaultModeID = "@Default_Mode_ID";
        ///<summary>
        ///SPCreateACR parameter LEDMode_ID constant.
        ///</summary>
        public const string SPParamLEDModeID = "@LEDMode_ID";
        ///<summary>
        ///SPCreateACR parameter Pre_Held_Open_Alarm constant.
        ///</summary>
        public const string SPParamPreHeldOpenAlarm = "@Pre_Held_Open_Alarm";
        ///<summary>
        ///SPCreateACR parameter Anti_Passback_Delay constant.
        ///</summary>
        public const string SPParamAntiPassbackDelay = "@Anti_Passback_Delay";
        ///<summary>
        ///SPCreateACR parameter ADA_Door_Strike_Time constant.
        ///</summary>
        public const string SPParamADADoorStrikeTime = "@ADA_Door_Strike_Time";
        ///<summary>
        ///SPCreateACR parameter ADA_Door_Hold_Open_Time constant.
        ///</summary>
        public const string SPParamADADoorHoldOpenTime = "@ADA_Door_Hold_Open_Time";
        ///<summary>
        ///SPCreateACR parameter RexTimeZoneMask constant.
        ///</summary>
        public const string SPParamRexTimeZoneMask = "@RexTimeZoneMask";
        ///<summary>
        ///SPCreateACR parameter RexTimeZoneMaskLast constant.
        ///</summary>
        public const string SPParamRexTimeZoneMaskLast = "@RexTimeZoneMaskLast";
        ///<summary>
        ///SPCreateACR parameter ReaderFlags constant.
        ///</summary>
        public const string SPParamReaderFlags = "@ReaderFlags";
        ///<summary>
        ///SPCreateACR parameter ExtFeatureType constant.
        ///</summary>
        public const string SPParamExtFeatureType = "@ExtFeatureType";
        ///<summary>
        ///SPCreateACR parameter OsdpLinked constant.
        ///</summary>
        public const string SPParamOsdpLinked = "@OsdpLinked";
        ///<summary>
        ///SPCreateACR parameter StrikeFollowerPulse constant.
        ///</summary>
        public const string SPParamStrikeFollowerPulse = "@StrikeFollowerPulse";
        ///<summary>
        ///SPCreateACR parameter StrikeFollowerDelay constant.
        ///</summary>
        public const string SPParamStrikeFollowerDelay = "@StrikeFollowerDelay";
        ///<summary>
        ///SPCreateACR parameter IsCheckInReader constant.
        ///</summary>
        public const string SPParamIsCheckInReader = "@IsCheckInReader";
        ///<summary>
        ///SPCreateACR parameter IsExemptFromCheckIn constant.
        ///</summary>
        public const string SPParamIsExemptFromCheckIn = "@IsExemptFromCheckIn";
        ///<summary>
        ///SPCreateACR parameter IsWiQ constant.
        ///</summary>
        public const string SPParamIsWiQ = "@IsWiQ";
        ///<summary>
        ///SPCreateACR column ACR_ID constant.
        ///</summary>
        public const string ColumnACRID = "ACR_ID";
        ///<summary>
        ///SPCreateACR column SCP_ID constant.
        ///</summary>
        public const string ColumnSCPID = "SCP_ID";
        ///<summary>
        ///SPCreateACR column Mercury_ACR_Index constant.
        ///</summary>
        public const string ColumnMercuryACRIndex = "Mercury_ACR_Index";
        ///<summary>
        ///SPCreateACR column Reader_Cfg_ID constant.
        ///</summary>
        public const string ColumnReaderCfgID = "Reader_Cfg_ID";
        ///<summary>
        ///SPCreateACR column Pair_ACR_ID constant.
        ///</summary>
        public const string ColumnPairACRID = "Pair_ACR_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Pair_ACR_Index constant.
        ///</summary>
        public const string ColumnMercuryPairAcrIndex = "Mercury_Pair_ACR_Index";
        ///<summary>
        ///SPCreateACR column Reader_SIO_ID constant.
        ///</summary>
        public const string ColumnReaderSIOID = "Reader_SIO_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Reader_SIO_Index constant.
        ///</summary>
        public const string ColumnMercuryReaderSIOIndex = "Mercury_Reader_SIO_Index";
        ///<summary>
        ///SPCreateACR column Reader_Reader_ID constant.
        ///</summary>
        public const string ColumnReaderReaderID = "Reader_Reader_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Reader_Index constant.
        ///</summary>
        public const string ColumnMercuryReaderIndex = "Mercury_Reader_Index";
        ///<summary>
        ///SPCreateACR column Strike_SIO_ID constant.
        ///</summary>
        public const string ColumnStrikeSIOID = "Strike_SIO_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Strike_SIO_Index constant.
        ///</summary>
        public const string ColumnMercuryStrikeSIOIndex = "Mercury_Strike_SIO_Index";
        ///<summary>
        ///SPCreateACR column Strike_Output_ID constant.
        ///</summary>
        public const string ColumnStrikeOutputID = "Strike_Output_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Strike_Index constant.
        ///</summary>
        public const string ColumnMercuryStrikeIndex = "Mercury_Strike_Index";
        ///<summary>
        ///SPCreateACR column Strike_Min_Time constant.
        ///</summary>
        public const string ColumnStrikeMinTime = "Strike_Min_Time";
        ///<summary>
        ///SPCreateACR column Strike_Max_Time constant.
        ///</summary>
        public const string ColumnStrikeMaxTime = "Strike_Max_Time";
        ///<summary>
        ///SPCreateACR column StrikeMode_ID constant.
        ///</summary>
        public const string ColumnStrikeModeID = "StrikeMode_ID";
        ///<summary>
        ///SPCreateACR column Door_SIO_ID constant.
        ///</summary>
        public const string ColumnDoorSIOID = "Door_SIO_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Door_SIO_Index constant.
        ///</summary>
        public const string ColumnMercuryDoorSIOIndex = "Mercury_Door_SIO_Index";
        ///<summary>
        ///SPCreateACR column Door_Input_ID constant.
        ///</summary>
        public const string ColumnDoorInputID = "Door_Input_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Door_Input_Index constant.
        ///</summary>
        public const string ColumnMercuryDoorInputIndex = "Mercury_Door_Input_Index";
        ///<summary>
        ///SPCreateACR column Door_Hold_Open_Time constant.
        ///</summary>
        public const string ColumnDoorHoldOpenTime = "Door_Hold_Open_Time";
        ///<summary>
        ///SPCreateACR column REX0_SIO_ID constant.
        ///</summary>
        public const string ColumnREX0SIOID = "REX0_SIO_ID";
        ///<summary>
        ///SPCreateACR column Mercury_REX0_SIO_Index constant.
        ///</summary>
        public const string ColumnMercuryREX0SIOIndex = "Mercury_REX0_SIO_Index";
        ///<summary>
        ///SPCreateACR column REX0_Input_ID constant.
        ///</summary>
        public const string ColumnREX0InputID = "REX0_Input_ID";
        ///<summary>
        ///SPCreateACR column Mercury_REX0_Input_Index constant.
        ///</summary>
        public const string ColumnMercuryREX0InputIndex = "Mercury_REX0_Input_Index";
        ///<summary>
        ///SPCreateACR column REX1_SIO_ID constant.
        ///</summary>
        public const string ColumnREX1SIOID = "REX1_SIO_ID";
        ///<summary>
        ///SPCreateACR column Mercury_REX1_SIO_Index constant.
        ///</summary>
        public const string ColumnMercuryREX1SIOIndex = "Mercury_REX1_SIO_Index";
        ///<summary>
        ///SPCreateACR column REX1_Input_ID constant.
        ///</summary>
        public const string ColumnREX1InputID = "REX1_Input_ID";
        ///<summary>
        ///SPCreateACR column Mercury_REX1_Input_Index constant.
        ///</summary>
        public const string ColumnMercuryREX1InputIndex = "Mercury_REX1_Input_Index";
        ///<summary>
        ///SPCreateACR column Alt_Reader_SIO_ID constant.
        ///</summary>
        public const string ColumnAltReaderSIOID = "Alt_Reader_SIO_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Alt_Reader_SIO_Index constant.
        ///</summary>
        public const string ColumnMercuryAltReaderSIOIndex = "Mercury_Alt_Reader_SIO_Index";
        ///<summary>
        ///SPCreateACR column Alt_Reader_Reader_ID constant.
        ///</summary>
        public const string ColumnAltReaderReaderID = "Alt_Reader_Reader_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Alt_Reader_Index constant.
        ///</summary>
        public const string ColumnMercuryAltReaderIndex = "Mercury_Alt_Reader_Index";
        ///<summary>
        ///SPCreateACR column Alt_Reader_Cfg_ID constant.
        ///</summary>
        public const string ColumnAltReaderCfgID = "Alt_Reader_Cfg_ID";
        ///<summary>
        ///SPCreateACR column CDFormatFlag constant.
        ///</summary>
        public const string ColumnCardDataFormatFlag = "CDFormatFlag";
        ///<summary>
        ///SPCreateACR column Anti_Passback_Mode_ID constant.
        ///</summary>
        public const string ColumnAntiPassbackModeID = "Anti_Passback_Mode_ID";
        ///<summary>
        ///SPCreateACR column Anti_Passback_Area_In_ID constant.
        ///</summary>
        public const string ColumnAntiPassbackAreaInID = "Anti_Passback_Area_In_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Antipassback_In_Index constant.
        ///</summary>
        public const string ColumnMercuryAntipassbackInIndex = "Mercury_Antipassback_In_Index";
        ///<summary>
        ///SPCreateACR column Anti_Passback_Area_to_ID constant.
        ///</summary>
        public const string ColumnAntiPassbackAreatoID = "Anti_Passback_Area_to_ID";
        ///<summary>
        ///SPCreateACR column Mercury_Antipassback_To_Index constant.
        ///</summary>
        public const string ColumnMercuryAntipassbackToIndex = "Mercury_Antipassback_To_Index";
        ///<summary>
        ///SPCreateACR column AcrControlFlags constant.
        ///</summary>
        public const string ColumnAcrControlFlags = "AcrControlFlags";
        ///<summary>
        ///SPCreateACR column Offline_Mode_ID constant.
        ///</summary>
        public const string ColumnOfflineModeID = "Offline_Mode_ID";
        ///<summary>
        ///SPCreateACR column Default_Mode_ID constant.
        ///</summary>
        public const string ColumnDefaultModeID = "Default_Mode_ID";
        ///<summary>
        ///SPCreateACR column LEDMode_ID constant.
        ///</summary>
        public const string ColumnLEDModeID = "LEDMode_ID";
        ///<summary>
        ///SPCreateACR column Pre_Held_Open_Alarm constant.
        ///</summary>
        public const string ColumnPreHeldOpenAlarm = "Pre_Held_Open_Alarm";
        ///<summary>
        ///SPCreateACR column Anti_Passback_Delay constant.
        ///</summary>
        public const string ColumnAntiPassbackDelay = "Anti_Passback_Delay";
        ///<summary>
        ///SPCreateACR column ADA_Door_Strike_Time constant.
        ///</summary>
        public const string ColumnADADoorStrikeTime = "ADA_Door_Strike_Time";
        ///<summary>
        ///SPCreateACR column ADA_Door_Hold_Open_Time constant.
        ///</summary>
        public const string ColumnADADoorHoldOpenTime = "ADA_Door_Hold_Open_Time";
        ///<summary>
        ///SPCreateACR column RexTimeZoneMask constant.
        ///</summary>
        public const string ColumnRexTimeZoneMask = "RexTimeZoneMask";
        ///<summary>
        ///SPCreateACR column RexTimeZoneMaskLast constant.
        ///</summary>
        public const string ColumnRexTimeZoneMaskLast = "RexTimeZoneMaskLast";
        ///<summary>
        ///SPCreateACR column ReaderFlags constant.
        ///</summary>
        public const string ColumnReaderFlags = "ReaderFlags";
        ///<summary>
        ///SPCreateACR column ExtFeatureType constant.
        ///</summary>
        public const string ColumnExtFeatureType = "ExtFeatureType";
        ///<summary>
        ///SPCreateACR column OsdpLinked constant.
        ///</summary>
        public const string ColumnOsdpLinked = "OsdpLinked";
        ///<summary>
        ///SPCreateACR column StrikeFollowerPulse constant.
        ///</summary>
        public const string ColumnStrikeFollowerPulse = "StrikeFollowerPulse";
        ///<summary>
        ///SPCreateACR column StrikeFollowerDelay constant.
        ///</summary>
        public const string ColumnStrikeFollowerDelay = "StrikeFollowerDelay";
        ///<summary>
        ///SPCreateACR column IsCheckInReader constant.
        ///</summary>
        public const string ColumnIsCheckInReader = "IsCheckInReader";
        ///<summary>
        ///SPCreateACR column IsExemptFromCheckIn constant.
        ///</summary>
        public const string ColumnIsExemptFromCheckIn = "IsExemptFromCheckIn";
        ///<summary>
        ///SPCreateACR column IsWiQ constant.
        ///</summary>
        public const string ColumnIsWiQ = "IsWiQ";
        #endregion
    }
}
