/*
 * Describes a clear code: its ID, description, kind and time zone, plus lists of logical-device
 * and elevator-output assignments. The scalar members use Order 0 to 3. The lists use Order 100
 * and 101, so they always come after the scalars, and the numbers in between are free for new
 * members.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwClearCode
    {
        [DataMember(IsRequired = false, Order = 0)]
        public System.String ClearCodeID { get; set; }
        [DataMember(IsRequired = false, Order = 1)]
        public System.String Description { get; set; }
        /// <summary>
        /// Regular is 0, so a clear code whose type was never set reads as Regular.
        /// </summary>
        [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
        public enum pwClearCodeType
        {
            [EnumMember]
            Regular = 0,
            [EnumMember]
            Temporary = 1,
            [EnumMember]
            Timed = 2
        };
        /// <summary>
        /// ClearCodeType is always written, even when it is Regular (0), because it does not set
        /// EmitDefaultValue=false.
        /// </summary>
        [DataMember(IsRequired = false, Order = 2)]
        public pwClearCodeType ClearCodeType { get; set; }
        [DataMember(IsRequired = false, EmitDefaultValue = false, Order = 3)]
        public PwTimeZone TimeZone { get; set; }
        /// <summary>
        /// Null lists are omitted from the payload. An empty list is not null, so it is still
        /// written as an empty element.
        /// </summary>
        [DataMember(IsRequired = false, EmitDefaultValue = false, Order = 100)]
        public System.Collections.Generic.List<PwClearCodeLD> LogDevs { get; set; }
        [DataMember(IsRequired = false, EmitDefaultValue = false, Order = 101)]
        public System.Collections.Generic.List<PwClearCodeEO> ElevatorOutputs { get; set; }
    }
}
