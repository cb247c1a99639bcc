/*
 * Wraps a single deviceId string in a data contract.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class LinkDeviceId
    {
        [DataMember(Name = "deviceId", Order = 1)]
        public string DeviceId { get; set; }
    }
}
