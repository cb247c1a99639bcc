/*
 * Encodes the area mode as a short in the data contract, with NOP at zero as the default.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum AreaMode : short
    {
        [EnumMember]
        NOP = 0x0,
        [EnumMember]
        DisableArea = 0x1,
        [EnumMember]
        EnableArea = 0x2
    }
}
