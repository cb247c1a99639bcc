/*
 * Serializes the anti-passback mode as a short, with None at 0 as the default and Unspecified at 6
 * for a mode not given.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum AntiPassbackMode : short
    {
        [EnumMember]
        None = 0,
        [EnumMember]
        AreaBasedSoft = 1,
        [EnumMember]
        AreaBasedHard = 2,
        [EnumMember]
        ReaderBasedTimeOrNextCard = 3,
        [EnumMember]
        ReaderBasedTimeOnly = 4,
        [EnumMember]
        AreaBasedTimeOnly = 5,
        [EnumMember]
        Unspecified = 6
    }
}
