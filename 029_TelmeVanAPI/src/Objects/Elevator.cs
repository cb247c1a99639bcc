/*
 * Wraps an elevator's access control reader record as a data-contract object. It copies part of
 * what a door exposes: controller and index, door input, reader and alternate reader IDs, reader
 * configurations, LED mode, and offline and default modes. It has no strike timing or
 * anti-passback properties. The constructor hands the reader to the base class, and ReadProperties
 * casts _accessUiItem back to Premisys.AccessControlReader, so the two must agree on type. Null
 * IDs become an Unspecified member or a null AccessMode in the same way as for doors.
 */
using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Elevator : ApiBaseObject
    {
        /// <summary>
        /// ControllerId, MercuryIndex and FloorCount are plain shorts, so ReadProperties casts
        /// their sources to short.
        /// </summary>
        [DataMember] public short ControllerId { get; private set; }
        [DataMember] public short MercuryIndex { get; private set; }
        [DataMember] public short? DoorIoBoardId { get; private set; }
        [DataMember] public short? AltReaderIoBoardId { get; private set; }
        [DataMember] public short? AltReaderReaderId { get; private set; }
        [DataMember] public short? DoorInputId { get; private set; }
        [DataMember] public short? ReaderReaderId { get; private set; }
        [DataMember] public short? ReaderIoBoardId { get; private set; }
        [DataMember] public short FloorCount { get; private set; }

        [DataMember] public Enums.ReaderConfiguration ReaderConfiguration { get; private set; }

        [DataMember] public Enums.ReaderConfiguration AltReaderConfiguration { get; private set; }
        [DataMember] public Enums.LedMode LedMode { get; private set; }

        [DataMember] public AcrMode OfflineMode { get; private set; }
        [DataMember] public AcrMode DefaultMode { get; private set; }


        public Elevator(Premisys.AccessControlReader elevatorAcr) : base(elevatorAcr)
        {
        }

        protected override void ReadProperties()
        {
            var elevatorAcr = (Premisys.AccessControlReader)_accessUiItem;
            ControllerId = (short)elevatorAcr.SCP_ID;
            MercuryIndex = (short)elevatorAcr.Mercury_ACR_Index;
            FloorCount = (short)elevatorAcr.StrikeMode_ID; //// Since elevators don't use strike mode, we can use this for floor count.
            DoorIoBoardId = elevatorAcr.Door_SIO_ID;
            AltReaderIoBoardId = elevatorAcr.Alt_Reader_SIO_ID;
            AltReaderReaderId = elevatorAcr.Alt_Reader_Reader_ID;
            DoorInputId = elevatorAcr.Door_Input_ID;
            ReaderReaderId = elevatorAcr.Reader_Reader_ID;
            ReaderIoBoardId = elevatorAcr.Reader_SIO_ID;
            ReaderConfiguration = (Enums.ReaderConfiguration)elevatorAcr.Reader_Cfg_ID;
            // A missing alternate reader configuration becomes Unspecificed instead of being cast.
            if (elevatorAcr.Alt_Reader_Cfg_ID != null)
            {
                AltReaderConfiguration = (Enums.ReaderConfiguration)elevatorAcr.Alt_Reader_Cfg_ID;
            }
            else
            {
                AltReaderConfiguration = Enums.ReaderConfiguration.Unspecificed;
            }
            if (elevatorAcr.LEDMode_ID != null)
            {
                LedMode = (Enums.LedMode)elevatorAcr.LEDMode_ID;
            }
            else
            {
                LedMode = Enums.LedMode.Unspecified;
            }
            // OfflineMode is null unless the reader has an offline mode ID; that ID is then
            // unwrapped to short for a new AcrMode. DefaultMode below follows the same rule.
            OfflineMode = null;
            if (elevatorAcr.Offline_Mode_ID != null) //// Nullable in the box
            {
                OfflineMode = new AcrMode((short)elevatorAcr.Offline_Mode_ID);
            }
            DefaultMode = null;
            if (elevatorAcr.Default_Mode_ID != null)
            {
                DefaultMode = new AcrMode((short)elevatorAcr.Default_Mode_ID);
            }

        }
    }
}
