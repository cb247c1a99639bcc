/*
 * Short product kinds that take implicit values 0 and 1 in declaration order.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum ProductType : short
    {
        [EnumMember]
        PremiSys,
        [EnumMember]
        PremiSysID
    }
}
