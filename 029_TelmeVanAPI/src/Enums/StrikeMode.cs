/*
 * Int-based strike mode where None is 0 and the default, Open is 1 and Close is 2.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum StrikeMode
    {
        [EnumMember]
        None = 0,
        [EnumMember]
        Open = 1,
        [EnumMember]
        Close = 2
    }
}
