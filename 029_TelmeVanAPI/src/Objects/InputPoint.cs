/*
 * Wraps a Premisys input point, copying its I/O board, controller and Mercury index along with its
 * optional debounce and hold time settings.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class InputPoint : ApiBaseObject
    {
        [DataMember] public short IoBoardId { get; private set; }
        [DataMember] public short MercuryIndex { get; private set; }
        [DataMember] public short? Debounce { get; private set; }
        [DataMember] public short? HoldTime { get; private set; }
        [DataMember] public short? ControllerId { get; private set; }

        public InputPoint(Premisys.InputPoint inputPoint) : base(inputPoint)
        {
        }

        protected override void ReadProperties()
        {
            var inputPoint = (Premisys.InputPoint)_accessUiItem;
            // IoBoardId comes from SIO_ID. ControllerId stays nullable, while the board ID and
            // index are plain shorts.
            IoBoardId = inputPoint.SIO_ID;
            ControllerId = inputPoint.SCP_ID;
            MercuryIndex = inputPoint.Mercury_Input_Index;
            Debounce = inputPoint.Debounce;
            HoldTime = inputPoint.Hold_Time;
        }
    }
}
