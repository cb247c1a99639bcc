/*
 * Has no explicit base type, so it is int-based. The first ten members take implicit values 0 to
 * 9, Telaris jumps to 0x80 (128), and RackArmor follows at 129.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum ControllerType
    {
        [EnumMember]
        Standard,
        [EnumMember]
        Compact,
        [EnumMember]
        Expandable,
        [EnumMember]
        TwoReader,
        [EnumMember]
        IP,
        [EnumMember]
        PoEOneDoor,
        [EnumMember]
        PremMSICS,
        [EnumMember]
        LPIP,
        [EnumMember]
        LPTwoReader,
        [EnumMember]
        LPPoEOneDoor,
        [EnumMember]
        Telaris = 0x80,
        [EnumMember]
        RackArmor = 129
    }
}
