/*
 * Groups the general and IP mode gateway configuration sections into one data contract, in that
 * order, so both travel in a single payload.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayConfig
    {
        [DataMember(Name = "genGatewayConfig", Order = 1)]
        public GenGatewayConfig GenGatewayConfig { get; set; }

        [DataMember(Name = "gatewayIpModeConfig", Order = 2)]
        public GatewayIpModeConfig GatewayIpModeConfig { get; set; }
    }
}
