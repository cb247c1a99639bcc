/*
 * Data contract carrying a device ID and description, plus a nested pwCategory enum of category
 * codes. The enum is not used as a member of this class.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwDeviceType
    {
        [DataMember(IsRequired = false, Order = 0)]
        public string DeviceID { get; set; }
        [DataMember(IsRequired = false, Order = 1)]
        public string Description { get; set; }

        /// <summary>
        /// The values are listed out of numeric order, for example 137 comes before 10. Only the
        /// numbers matter on the wire. None, with value 0, is the default.
        /// </summary>
        [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
        public enum pwCategory
        {
            [EnumMember]
            None = 0,
            [EnumMember]
            Channel = 3,
            [EnumMember]
            Panel = 4,
            [EnumMember]
            Reader = 8,
            [EnumMember]
            InputPoint = 9,
            [EnumMember]
            AlarmTypes = 11,
            [EnumMember]
            Portal = 137,
            [EnumMember]
            OutputPoint = 10,
            [EnumMember]
            Workstations = 18,
            [EnumMember]
            IntrusionGroup = 136,
            [EnumMember]
            GalaxyZone = 134,
            [EnumMember]
            Keypad = 148,
            [EnumMember]
            RemoteIO = 146,
            [EnumMember]
            Subpanel = 5,
            [EnumMember]
            IntrusionZoneList = 135
        };
    }
}
