using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    /// <summary>The option bits of an alarm priority level, as AlarmPriority(int flags) reads them.</summary>
    [Flags]
    [DataContract]
    public enum AlarmPriorities
    {
        [EnumMember]
        Clear = 0x01,
        [EnumMember]
        AutoAck = 0x02,
        [EnumMember]
        CredentialsOnAck = 0x04,
        [EnumMember]
        CredentialsOnClear = 0x08,
        [EnumMember]
        NotesOnAck = 0x10
    }
}
