/*
 * Short command that clears (0) or sets (1) the monitor point mask.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum MonitorPointCommand: short
    {
        [EnumMember]
        ClearMask = 0,
        [EnumMember]
        SetMask = 1
    }
}
