/*
 * Pairs a gateway's Ethernet and Wi-Fi client interface properties and renders both in one log
 * line.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayIpv4Properties
    {
        [DataMember(Name = "ethernetProperties", Order = 1)]
        public GatewayEthernetProperties EthernetProperties { get; set; }

        [DataMember(Name = "wifiClientProperties", Order = 2)]
        public GatewayWifiClientProperties WifiClientProperties { get; set; }

        /// <summary>
        /// Concatenation calls each nested object's ToString, so the Ethernet part expands into its
        /// three labeled fields. A null part leaves only its label.
        /// </summary>
        public override string ToString()
        {
            var logStringBuilder = new StringBuilder();
            logStringBuilder.Append(" EthernetProperties:" + EthernetProperties);
            logStringBuilder.Append(" WifiClientProperties:" + WifiClientProperties);

            return logStringBuilder.ToString();
        }
    }
}
