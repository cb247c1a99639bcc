/*
 * Links a clear code ID to one elevator output, given as PwLogDevHardware, and a time zone. All
 * three members are written even when null.
 */
using System;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwClearCodeEO
    {
        [DataMember(IsRequired = false, Order = 0)]
        public System.String ClearCodeID { get; set; }
        [DataMember(IsRequired = false, Order = 1)]
        public PwLogDevHardware ElevatorOutput { get; set; }
        [DataMember(IsRequired = false, Order = 2)]
        public PwTimeZone TimeZone { get; set; }
    }
}
