/*
 * Pairs a GatewayRequest with a raw ResponseString and does no parsing of its own.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayResponse
    {
        [DataMember]
        public GatewayRequest Request { get; set; }

        [DataMember]
        public string ResponseString { get; set; }
    }
}
