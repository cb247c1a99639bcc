/*
 * Holds one NextLockStatus under the key "lockState"; GatewayLockControl nests this object.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLockState
    {
        [DataMember(Name = "lockState", Order = 1)]
        public NextLockStatus LockState { get; set; }
    }
}
