/*
 * Holds the nested pwResource enum; the outer class has no contract attributes or members of its
 * own.
 */
using System.Runtime.Serialization;
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    public class PwHardware
    {
        /// <summary>
        /// Types of Logically Named Resources
        /// Really belongs in a utility class
        /// </summary>
        [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
        public enum pwResource
        {
            /// <summary>
            /// With DataContract on an enum, only members marked EnumMember are serialized, and
            /// they are written by name; the explicit numbers matter only where ints are cast to
            /// this enum.
            /// </summary>
            [System.Runtime.Serialization.EnumMember]
            Channel = 3,
            [System.Runtime.Serialization.EnumMember]
            Panel = 4,
            [System.Runtime.Serialization.EnumMember]
            CCTVCameraView = 24,
            [System.Runtime.Serialization.EnumMember]
            CCTVMonitor = 25,
            [System.Runtime.Serialization.EnumMember]
            IntercomStation = 96,
            [System.Runtime.Serialization.EnumMember]
            HardwareClass = 111
        }
    }
}
