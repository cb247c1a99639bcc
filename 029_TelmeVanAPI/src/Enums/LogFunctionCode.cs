/*
 * Int-based values 0 to 2 that select how much is logged, with LogAllChanges as the zero default.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum LogFunctionCode
    {
        [EnumMember]
        LogAllChanges = 0,
        [EnumMember]
        DoNotLogMasked = 1,
        [EnumMember]
        DoNotLogMaskedAndNoFaultToFault = 2
    }
}
