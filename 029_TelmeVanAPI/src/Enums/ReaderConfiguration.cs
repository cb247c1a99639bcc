/*
 * Short reader setups. Value 3 is skipped, the elevator modes take 4 and 5, and 6 marks a
 * configuration that was not specified.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum ReaderConfiguration: short
    {
        [EnumMember]
        Single = 0,
        [EnumMember]
        Master = 1,
        [EnumMember]
        Slave = 2,
        [EnumMember]
        ElevatorNoFloorSelection = 4,
        [EnumMember]
        ElevatorFloorSelection = 5,
        [EnumMember]
        Unspecificed = 6
    }
}
