/*
 * Wraps a GatewayLockState under the key "lockControl", so the NextLockStatus value nests two
 * levels deep.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLockControl
    {
        [DataMember(Name = "lockControl", Order = 1)]
        public GatewayLockState LockControl { get; set; }
    }
}
