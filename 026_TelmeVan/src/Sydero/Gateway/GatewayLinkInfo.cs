/*
 * Wraps a LinkInfo under the key "linkInfo", adding one nesting level to the payload.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLinkInfo
    {
        [DataMember(Name = "linkInfo", Order = 1)]
        public LinkInfo LinkInfo { get; set; }
    }
}
