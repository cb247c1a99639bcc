/*
 * Holds the gateway's IP addressing choices as strings: discovery method, fixed address, default
 * gateway, netmask and two DNS entries. It can log them as one line and compare two configurations
 * field by field, which lets a caller tell whether two configurations differ.
 */
using System;
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayIpModeConfig
    {
        [DataMember(Name = "discoveryMethod", Order = 1)]
        public string DiscoveryMethod { get; set; }

        [DataMember(Name = "fixedIpAddr", Order = 2)]
        public string FixedIpAddr { get; set; }

        [DataMember(Name = "defGatewayIpAddr", Order = 3)]
        public string DefGatewayIpAddr { get; set; }

        [DataMember(Name = "netmask", Order = 4)]
        public string Netmask { get; set; }

        [DataMember(Name = "ipDnsAddr", Order = 5)]
        public string IpDnsAddr { get; set; }

        [DataMember(Name = "altDnsAddr", Order = 6)]
        public string AltDnsAddr { get; set; }

        /// <summary>
        /// Lists all six members in declaration order, each prefixed with a space; nulls print as
        /// an empty value after their label.
        /// </summary>
        public override string ToString()
        {
            var logStringBuilder = new StringBuilder();
            logStringBuilder.Append(" DiscoveryMethod:" + DiscoveryMethod);
            logStringBuilder.Append(" FixedIpAddr:" + FixedIpAddr);
            logStringBuilder.Append(" DefGatewayIpAddr:" + DefGatewayIpAddr);
            logStringBuilder.Append(" Netmask:" + Netmask);
            logStringBuilder.Append(" IpDnsAddr:" + IpDnsAddr);
            logStringBuilder.Append(" AltDnsAddr:" + AltDnsAddr);

            return logStringBuilder.ToString();
        }

        /// <summary>
        /// This overloads rather than overrides object.Equals, so it runs only when called with a
        /// GatewayIpModeConfig-typed argument. Collections using default equality still compare by
        /// reference.
        /// </summary>
        public bool Equals(GatewayIpModeConfig gatewayIpModeConfigToCompare)
        {
            if (null == gatewayIpModeConfigToCompare)
            {
                return (false);
            }

            // All six comparisons are ordinal, so letter case and trailing spaces count: "abc" and
            // "ABC" differ. Two nulls in the same member compare equal, but null against an empty
            // string does not.
            return (string.Equals (DiscoveryMethod, gatewayIpModeConfigToCompare.DiscoveryMethod, StringComparison.Ordinal)
                    && (string.Equals(FixedIpAddr, gatewayIpModeConfigToCompare.FixedIpAddr, StringComparison.Ordinal))
                    && (string.Equals(DefGatewayIpAddr, gatewayIpModeConfigToCompare.DefGatewayIpAddr, StringComparison.Ordinal))
                    && (string.Equals(Netmask, gatewayIpModeConfigToCompare.Netmask, StringComparison.Ordinal))
                    && (string.Equals(IpDnsAddr, gatewayIpModeConfigToCompare.IpDnsAddr, StringComparison.Ordinal))
                    && (string.Equals(AltDnsAddr, gatewayIpModeConfigToCompare.AltDnsAddr, StringComparison.Ordinal)));
        }
    }
}
