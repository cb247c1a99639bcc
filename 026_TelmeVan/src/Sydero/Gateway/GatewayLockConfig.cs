/*
 * Wraps an NdeLockConfigurationModel under the key "config", bringing the NdeLock model into a
 * Gateway payload.
 */
using System.Runtime.Serialization;
using TelmeVan.Sydero.NdeLock;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLockConfig
    {
        [DataMember(Name = "config", Order = 1)]
        public NdeLockConfigurationModel Config { get; set; }
    }
}
