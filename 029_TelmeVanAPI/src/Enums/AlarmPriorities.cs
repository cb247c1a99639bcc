using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    /// <summary>
    /// The option bits of an alarm priority level, as AlarmPriority(int flags) reads them: the
    /// bits of the priority's flags as TelmeVan.Types.AlarmAckPriorityFlags numbers them.
    /// </summary>
    [Flags]
    [DataContract]
    public enum AlarmPriorities
    {
        [EnumMember]
        Clear = TelmeVan.Types.AlarmAckPriorityFlags.AllowOneStepClear,
        [EnumMember]
        AutoAck = TelmeVan.Types.AlarmAckPriorityFlags.AllowOneStepAcknowledge,
        [EnumMember]
        CredentialsOnAck = TelmeVan.Types.AlarmAckPriorityFlags.RequireUsernameAndPasswordToAcknowledge,
        [EnumMember]
        CredentialsOnClear = TelmeVan.Types.AlarmAckPriorityFlags.RequireUsernameAndPasswordToClear,
        [EnumMember]
        NotesOnAck = TelmeVan.Types.AlarmAckPriorityFlags.RequiresNotes
    }
}
