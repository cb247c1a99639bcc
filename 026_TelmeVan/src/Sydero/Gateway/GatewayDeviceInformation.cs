/*
 * Wraps a GatewayDeviceInfo under the key "gatewayDeviceInfo", so the info sits one level down in
 * the payload.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayDeviceInformation
    {
        [DataMember(Name = "gatewayDeviceInfo", Order = 1)]
        public GatewayDeviceInfo GatewayDeviceInfo { get; set; }
    }
}
