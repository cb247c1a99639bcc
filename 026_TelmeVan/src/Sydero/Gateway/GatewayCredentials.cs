/*
 * Wraps a single Credential under the key "credentials", one level down in the payload.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayCredentials
    {
        [DataMember(Name = "credentials", Order = 1)]
        public Credential Credentials { get; set; }
    }
}
