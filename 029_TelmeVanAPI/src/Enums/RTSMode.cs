/*
 * RTS line settings as shorts with implicit values 0 to 4, so On is the default.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum RTSMode: short
    {
        [EnumMember]
        On,
        [EnumMember]
        Toggle,
        [EnumMember]
        Off,
        [EnumMember]
        Handshake,
        [EnumMember]
        Unknown
    }
}
