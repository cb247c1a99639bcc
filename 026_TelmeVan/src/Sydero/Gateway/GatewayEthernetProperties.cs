/*
 * Holds the Ethernet interface's assigned address, default gateway and netmask as strings, and
 * renders them as one log line.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayEthernetProperties
    {
        [DataMember(Name = "assignedIpAddr", Order = 1)]
        public string AssignedIpAddr { get; set; }

        [DataMember(Name = "defGatewayIpAddr", Order = 2)]
        public string DefGatewayIpAddr { get; set; }

        [DataMember(Name = "netmask", Order = 3)]
        public string Netmask { get; set; }

        /// <summary>
        /// Every segment starts with a space, so the result begins with one and can be appended
        /// right after a label. Null values print as an empty value after their label.
        /// </summary>
        public override string ToString()
        {
            var logStringBuilder = new StringBuilder();
            logStringBuilder.Append(" AssignedIpAddr:" + this.AssignedIpAddr);
            logStringBuilder.Append(" DefGatewayIpAddr:" + this.DefGatewayIpAddr);
            logStringBuilder.Append(" Netmask:" + this.Netmask);

            return logStringBuilder.ToString();
        }
    }
}
