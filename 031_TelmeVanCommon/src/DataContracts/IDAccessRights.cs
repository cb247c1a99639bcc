/*
 * Serializable contracts that carry a cardholder's access rights. Each door or elevator grant ties
 * a cardholder ID and card number to a time zone and either a door or an elevator floor, and
 * IDAccessRights gathers both kinds into two lists.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDDoorAccessRights
    {
        [DataMember]
        public long Cardholder_ID { get; set; }

        [DataMember]
        public ulong CardNumber { get; set; }

        [DataMember]
        public IDTimeZone TimeZone { get; set; }

        [DataMember]
        public IDDoor Door { get; set; }
    }

    [DataContract]
    public class IDElevatorAccessRights
    {
        [DataMember]
        public long Cardholder_ID { get; set; }

        [DataMember]
        public ulong CardNumber { get; set; }

        [DataMember]
        public IDTimeZone TimeZone { get; set; }

        [DataMember]
        public IDElevator Elevator { get; set; }

        [DataMember]
        public ushort ElevatorFloor { get; set; }
    }

    [DataContract]
    public class IDAccessRights
    {
        [DataMember]
        public List<IDDoorAccessRights> DoorRights { get; set; }

        [DataMember]
        public List<IDElevatorAccessRights> ElevatorRights { get; set; }

        public IDAccessRights()
        {
            // Both lists start empty when the object is built with new, so callers can add grants
            // without checking for null first.
            DoorRights = new List<IDDoorAccessRights>();
            ElevatorRights = new List<IDElevatorAccessRights>();
        }
    }
}
