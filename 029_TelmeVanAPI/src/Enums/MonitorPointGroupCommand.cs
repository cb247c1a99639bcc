/*
 * Short commands starting at 1; the rest follow implicitly, so OverrideArm is 5 and 0 matches no
 * member.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum MonitorPointGroupCommand: short
    {
        [EnumMember]
        Access = 1,
        [EnumMember]
        MaskUnmask,
        [EnumMember]
        ForceArm,
        [EnumMember]
        Arm,
        [EnumMember]
        OverrideArm
    }
}
