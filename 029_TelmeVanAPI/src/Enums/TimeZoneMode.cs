/*
 * Short time zone mode: AlwaysInactive (0, the default), AlwaysActive (1) or Normal (2).
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum TimeZoneMode : short
    {
        [EnumMember]
        AlwaysInactive = 0,
        [EnumMember]
        AlwaysActive = 1,
        [EnumMember]
        Normal = 2
    }
}
