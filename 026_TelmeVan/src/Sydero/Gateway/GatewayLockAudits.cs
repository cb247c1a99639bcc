/*
 * Wraps a single edge device's audit record under the key "edgeDevice", unlike GatewayAudits,
 * which holds a list.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLockAudits
    {
        [DataMember(Name = "edgeDevice", Order = 1)]
        public EdgeDeviceAudits EdgeDeviceAudits { get; set; }
    }
}
