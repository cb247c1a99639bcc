/*
 * Wraps a door's access control reader record as a data-contract object whose properties copy the
 * reader's settings: controller, strike and hold-open timing, anti-passback areas, I/O board,
 * input, output and reader IDs, and its mode and configuration values. The constructor passes the
 * reader to the base class, and ReadProperties reads it back from the inherited _accessUiItem
 * field, so that field must hold an AccessControlReader. Plain IDs and times are copied unchanged.
 * Mode and configuration values are converted, and the nullable ones become an Unspecified member
 * or null when the source has no value. All setters are private, so only ReadProperties sets these
 * values.
 */
using TelmeVan.API.Enums;
using TelmeVan.Premisys;
using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Door : ApiBaseObject
    {

        /// <summary>
        /// Nullable shorts mirror the source fields, so a missing value stays null rather than
        /// becoming zero.
        /// </summary>
        [DataMember] public short? ControllerId { get; private set; }
        [DataMember] public short? MercuryIndex { get; private set; }
        [DataMember] public short? PairAcrId { get; private set; }
        [DataMember] public short? StrikeMinTime { get; private set; }
        [DataMember] public short? StrikeMaxTime { get; private set; }
        [DataMember] public short? DoorHoldOpenTime { get; private set; }
        [DataMember] public short? AntiPassbackAreaInId { get; private set; }
        [DataMember] public short? AntiPassbackAreaToId { get; private set; }
        [DataMember] public short? PreHeldOpenAlarm { get; private set; }
        /// <summary>
        /// StrikeMode, ReaderConfiguration, LedMode and AntiPassbackMode are filled by casting
        /// source numbers. The cast keeps any number, whether or not the enum names it.
        /// </summary>
        [DataMember] public StrikeMode StrikeMode { get; private set; }
        [DataMember] public short? AntiPassbackDelay { get; private set; }
        [DataMember] public short? AdaDoorStrikeTime { get; private set; }
        [DataMember] public short? AdaDoorHoldOpenTime { get; private set; }
        [DataMember] public short? StrikeIoBoardId { get; private set; }
        [DataMember] public short? DoorIoBoardId { get; private set; }
        [DataMember] public short? Rex0IoBoardId { get; private set; }
        [DataMember] public short? Rex1IoBoardId { get; private set; }
        [DataMember] public short? AltReaderIoBoardId { get; private set; }
        [DataMember] public short? AltReaderReaderId { get; private set; }
        [DataMember] public short? Rex1InputId { get; private set; }
        [DataMember] public short? Rex0InputId { get; private set; }
        [DataMember] public short? DoorInputId { get; private set; }
        [DataMember] public short? StrikeOutputId { get; private set; }
        [DataMember] public short? ReaderReaderId { get; private set; }
        [DataMember] public short? ReaderIoBoardId { get; private set; }
        [DataMember] public ReaderConfiguration ReaderConfiguration { get; private set; }
        [DataMember] public ReaderConfiguration AltReaderConfiguration { get; private set; }
        [DataMember] public LedMode LedMode { get; private set; }
        /// <summary>
        /// OfflineMode and DefaultMode are AcrMode objects, and each is null when the reader has no
        /// matching mode ID.
        /// </summary>
        [DataMember] public AcrMode OfflineMode { get; private set; }
        [DataMember] public AcrMode DefaultMode { get; private set; }
        [DataMember] public AntiPassbackMode AntiPassbackMode { get; private set; }

        public Door(AccessControlReader doorAcr) : base(doorAcr)
        {
        }

        protected override void ReadProperties()
        {
            // The cast throws InvalidCastException unless the wrapped item is an
            // AccessControlReader, which is the only type the constructor accepts.
            var doorAcr = (AccessControlReader)_accessUiItem;
            ControllerId = doorAcr.SCP_ID;
            MercuryIndex = doorAcr.Mercury_ACR_Index;
            PairAcrId = doorAcr.Pair_ACR_ID;
            StrikeMinTime = doorAcr.Strike_Min_Time;
            StrikeMaxTime = doorAcr.Strike_Max_Time;
            DoorHoldOpenTime = doorAcr.Door_Hold_Open_Time;
            AntiPassbackAreaInId = doorAcr.Anti_Passback_Area_In_ID;
            AntiPassbackAreaToId = doorAcr.Anti_Passback_Area_to_ID;
            PreHeldOpenAlarm = doorAcr.Pre_Held_Open_Alarm; 
            AntiPassbackDelay = doorAcr.Anti_Passback_Delay;
            AdaDoorStrikeTime = doorAcr.ADA_Door_Strike_Time;
            AdaDoorHoldOpenTime = doorAcr.ADA_Door_Hold_Open_Time;
            StrikeIoBoardId = doorAcr.Strike_SIO_ID;
            DoorIoBoardId = doorAcr.Door_SIO_ID;
            Rex0IoBoardId = doorAcr.REX0_SIO_ID;
            Rex1IoBoardId = doorAcr.REX1_SIO_ID;
            AltReaderIoBoardId = doorAcr.Alt_Reader_SIO_ID;
            AltReaderReaderId = doorAcr.Alt_Reader_Reader_ID;
            Rex1InputId = doorAcr.REX1_Input_ID;
            Rex0InputId = doorAcr.REX0_Input_ID;
            DoorInputId = doorAcr.Door_Input_ID;
            StrikeOutputId = doorAcr.Strike_Output_ID;
            ReaderReaderId = doorAcr.Reader_Reader_ID;
            ReaderIoBoardId = doorAcr.Reader_SIO_ID;
            // These two values are cast with no fallback. For example, a StrikeMode_ID of 2
            // becomes (StrikeMode)2.
            StrikeMode = (StrikeMode)doorAcr.StrikeMode_ID;
            ReaderConfiguration = (ReaderConfiguration)doorAcr.Reader_Cfg_ID;
            // A missing alternate reader configuration maps to ReaderConfiguration.Unspecificed,
            // spelled as the enum declares it, instead of being cast.
            if (doorAcr.Alt_Reader_Cfg_ID != null)
            {
                AltReaderConfiguration = (ReaderConfiguration)doorAcr.Alt_Reader_Cfg_ID;
            }
            else
            {
                AltReaderConfiguration = ReaderConfiguration.Unspecificed;
            }
            if (doorAcr.LEDMode_ID != null)
            {
                LedMode = (LedMode)doorAcr.LEDMode_ID;
            }
            else
            {
                LedMode = LedMode.Unspecified;
            }
            // OfflineMode is reset to null first, so a door with no offline mode ID ends up with
            // no AcrMode. When an ID exists, it is unwrapped to short and passed to a new AcrMode.
            OfflineMode = null;
            if (doorAcr.Offline_Mode_ID != null) //// Nullable in the box
            {
                OfflineMode = new AcrMode((short)doorAcr.Offline_Mode_ID);
            }
            // Same pattern as OfflineMode: null unless Default_Mode_ID has a value.
            DefaultMode = null;
            if (doorAcr.Default_Mode_ID != null)
            {
                DefaultMode = new AcrMode((short)doorAcr.Default_Mode_ID);
            }
            // Defaults to Unspecified and is overwritten only when the reader carries an
            // anti-passback mode ID.
            AntiPassbackMode = AntiPassbackMode.Unspecified;
            if (doorAcr.Anti_Passback_Mode_ID != null)
            {
                AntiPassbackMode = (AntiPassbackMode)doorAcr.Anti_Passback_Mode_ID;
            }
        }
    }
}
