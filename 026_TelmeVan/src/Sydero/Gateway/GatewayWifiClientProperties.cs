/*
 * Holds the address, default gateway and netmask assigned to a gateway's Wi-Fi client as strings
 * under a data contract, and renders them as one line of text.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayWifiClientProperties
    {
        [DataMember(Name = "assignedIpAddr", Order = 1)]
        public string AssignedIpAddr { get; set; }

        [DataMember(Name = "defGatewayIpAddr", Order = 2)]
        public string DefGatewayIpAddr { get; set; }

        [DataMember(Name = "netmask", Order = 3)]
        public string Netmask { get; set; }

        /// <summary>
        /// Output has the form " AssignedIpAddr:x DefGatewayIpAddr:y Netmask:z"; no field is
        /// validated or parsed as an address.
        /// </summary>
        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.Append(" AssignedIpAddr:" + AssignedIpAddr);
            sb.Append(" DefGatewayIpAddr:" + DefGatewayIpAddr);
            sb.Append(" Netmask:" + Netmask);
            return sb.ToString();
        }
    }
}
