/*
 * Links a clear code ID to one logical device with a time zone and an alternate time zone.
 */
using System;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwClearCodeLD
    {
        [DataMember(IsRequired = false, Order = 0)]
        public System.String ClearCodeID { get; set; }
        [DataMember(IsRequired = false, Order = 1)]
        public PwLogDev LogDev { get; set; }
        /// <summary>
        /// Both time zones are skipped when null, but the ID and the device are always written.
        /// </summary>
        [DataMember(IsRequired = false, EmitDefaultValue = false, Order = 2)]
        public PwTimeZone TimeZone { get; set; }
        [DataMember(IsRequired = false, EmitDefaultValue = false, Order = 3)]
        public PwTimeZone AltTimeZone { get; set; }
    }
}
