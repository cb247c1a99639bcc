/*
 * Outer envelope that nests a GatewayConfig under the key "gatewayConfig", adding one level to the
 * payload.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayDeviceConfig
    {
        [DataMember(Name = "gatewayConfig", Order = 1)]
        public GatewayConfig GatewayConfig { get; set; }
    }
}
