/*
 * Wraps one EdgeDeviceParams under the key "edgeDevice", adding a single nesting level.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLockParams
    {
        [DataMember(Name = "edgeDevice", Order = 1)]
        public EdgeDeviceParams EdgeDeviceParams { get; set; }
    }
}
