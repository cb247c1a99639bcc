/*
 * Encodes how a connection is made as a short: serial at 0, then modem dial-out, dial-in and dual,
 * then outbound and inbound network.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum CommType : short
    {
        [EnumMember]
        Serial = 0,
        [EnumMember]
        ModemDialOut = 1,
        [EnumMember]
        ModemDialIn = 2,
        [EnumMember]
        ModemDual = 3,
        [EnumMember]
        NetworkOut = 4,
        [EnumMember]
        NetworkIn = 5
    }
}
