/*
 * Wraps a list of edge device audit records under the key "edgeDevices". The list is null until a
 * serializer or caller sets it.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayAudits
    {
        [DataMember(Name = "edgeDevices", Order = 1)]
        public List<EdgeDeviceAudits> EdgeDeviceAudits { get; set; }
    }
}
