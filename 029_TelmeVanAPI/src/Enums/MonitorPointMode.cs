/*
 * Int-based mode with Normal at 0 as the default, then non-latching (1) and latching (2).
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum MonitorPointMode
    {
        [EnumMember]
        Normal = 0,
        [EnumMember]
        NonLatching = 1,
        [EnumMember]
        Latching = 2
    }
}
