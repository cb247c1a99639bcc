/*
 * Wraps a Premisys output point, copying its I/O board, controller and Mercury index and
 * converting RelayMode_ID to the RelayMode enum.
 */
using TelmeVan.API.Enums;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class OutputPoint : ApiBaseObject
    {
        [DataMember] public short IoBoardId { get; private set; }
        [DataMember] public short ControllerId { get; private set; }
        [DataMember] public RelayMode RelayMode { get; private set; }
        [DataMember] public short MercuryIndex { get; private set; }



        public OutputPoint(Premisys.OutputPoint outputPoint) : base(outputPoint)
        {
        }

        protected override void ReadProperties()
        {
            var outputPoint = (Premisys.OutputPoint)_accessUiItem;
            IoBoardId = outputPoint.SIO_ID;
            ControllerId = (short)outputPoint.SCP_ID;
            // The cast keeps whatever number the record holds, whether or not RelayMode names it.
            RelayMode = (RelayMode)outputPoint.RelayMode_ID;
            MercuryIndex = outputPoint.Mercury_Output_Index;
        }
    }
}
