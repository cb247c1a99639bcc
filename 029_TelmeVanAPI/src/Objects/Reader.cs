/*
 * Wraps a Premisys reader. It copies the I/O board, Mercury index and controller, along with the
 * keypad mode, LED drive mode and card data flags, which arrive as strings and a string list.
 */
using TelmeVan.Premisys;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Reader : ApiBaseObject
    {
        [DataMember] public short IoBoardId { get; private set; }
        [DataMember] public short MercuryIndex { get; private set; }
        [DataMember] public string KeypadMode { get; private set; }
        [DataMember] public short ControllerId { get; private set; }
        [DataMember] public string LedDriveMode { get; private set; }
        [DataMember] public List<string> CardDataFlags { get; private set; }


        public Reader(Premisys.Reader reader) : base(reader)
        {
        }

        protected override void ReadProperties()
        {
            var reader = (Premisys.Reader)_accessUiItem;
            IoBoardId = reader.SIO_ID;
            MercuryIndex = reader.Mercury_Reader_Index;
            KeypadMode = reader.KeypadMode;
            LedDriveMode = reader.LedDriveMode;
            CardDataFlags = reader.CardDataFlags;
            // ControllerId is a plain short, so SCP_ID is cast to it.
            ControllerId = (short)reader.SCP_ID;
        }
    }
}
