/*
 * Int-based relay polarity: Normal is 0 and the default, Inverted is 1.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum RelayMode
    {
        [EnumMember]
        Normal = 0,
        [EnumMember]
        Inverted = 1
    }
}
