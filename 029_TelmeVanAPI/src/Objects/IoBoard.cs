/*
 * Wraps a Premisys SIO record as an I/O board. It exposes only the controller ID and Mercury
 * index, both cast to short in ReadProperties.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class IoBoard : ApiBaseObject
    {
        [DataMember] public short ControllerId { get; private set; }
        [DataMember] public short MercuryIndex { get; private set; }

        public IoBoard(Premisys.SIO ioBoard) : base(ioBoard)
        {
        }

        protected override void ReadProperties()
        {
            var ioBoard = (Premisys.SIO)_accessUiItem;
            ControllerId = (short)ioBoard.SCP_ID;
            MercuryIndex = (short)ioBoard.Mercury_SIO_Index;
        }
    }
}
