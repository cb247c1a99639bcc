/*
 * Exposes a resident door's lock identifier, door ID and relock delay. Unlike most objects here,
 * its setters are public.
 */
using TelmeVan.Premisys;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class ResidentDoor : ApiBaseObject
    {
        [DataMember]
        public string DeviceId { get; set; }

        [DataMember]
        public int? DoorId { get; set; }

        [DataMember]
        public int? RelockDelay { get; set; }

        public ResidentDoor(AccessUIBase accessUiItem) : base(accessUiItem) { }

        protected override void ReadProperties()
        {
            // The constructor accepts any AccessUIBase, but this cast throws InvalidCastException
            // unless the item is an AccessControlReader.
            var doorAcr = (AccessControlReader)_accessUiItem;
            DeviceId = doorAcr.LockIdentifier;
            DoorId = doorAcr.DoorId;
            // The relock delay is read from the reader's Strike_Min_Time.
            RelockDelay = doorAcr.Strike_Min_Time;
        }
    }
}
