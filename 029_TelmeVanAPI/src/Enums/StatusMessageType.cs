/*
 * Int-based kinds of status message, numbered 0 to 10 without gaps. Several names repeat
 * AccessObjectType members with different numbers; Door, for example, is 7 here and 70 there, so a
 * value cannot be cast from one enum to the other.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum StatusMessageType
    {
        [EnumMember]
        ControllerIdReport = 0,
        [EnumMember]
        ControllerPortDriver = 1,
        [EnumMember]
        ControllerTransaction = 2,
        [EnumMember]
        IoBoard = 3,
        [EnumMember]
        ControlPoint = 4,
        [EnumMember]
        MonitorPoint = 5,
        [EnumMember]
        MonitorPointGroup = 6,
        [EnumMember]
        Door = 7,
        [EnumMember]
        Elevator = 8,
        [EnumMember]
        AccessArea = 9,
        [EnumMember]
        TimeZone = 10
    }
}
