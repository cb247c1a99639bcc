/*
 * Wraps the sequence of GatewayScanDeviceInfo items that is serialized under the name
 * gatewayScanList.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayScanDeviceList
    {
        /// <summary>
        /// A new instance starts with an empty list rather than null, though the setter can still
        /// assign null.
        /// </summary>
        public GatewayScanDeviceList()
        {
            GatewayScanList = new List<GatewayScanDeviceInfo>();
        }
        [DataMember(Name = "gatewayScanList", Order = 1)]
        public IEnumerable<GatewayScanDeviceInfo> GatewayScanList { get; set; }
    }
}
