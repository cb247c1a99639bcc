/*
 * Gathers a gateway's firmware versions, Wi-Fi settings, parameters, IPv4 interfaces,
 * GatewayRsiModeConfig and GatewayIpModeConfig into one data contract, and flattens them into a
 * single log line.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayDeviceInfo
    {
        [DataMember(Name = "fwVer", Order = 1)]
        public GatewayFirmwareVersion FwVer { get; set; }

        [DataMember(Name = "wifiStngs", Order = 2)]
        public GatewayWifiSettings WifiStngs { get; set; }

        [DataMember(Name = "gatewayParameters", Order = 3)]
        public GatewayParameters GatewayParameters { get; set; }

        [DataMember(Name = "ipv4Interfaces", Order = 4)]
        public GatewayIpv4Properties Ipv4Interfaces { get; set; }

        [DataMember(Name = "gatewayRsiModeConfig", Order = 5)]
        public GatewayRsiModeConfig GatewayRsiModeConfig { get; set; }

        [DataMember(Name = "gatewayIpModeConfig", Order = 6)]
        public GatewayIpModeConfig GatewayIpModeConfig { get; set; }

        /// <summary>
        /// Each section is concatenated, which calls its ToString. A null section contributes
        /// nothing after its label, so the line still forms. FwVer, GatewayParameters,
        /// Ipv4Interfaces and GatewayIpModeConfig expand into their own labeled fields, giving one
        /// long space-separated line.
        /// </summary>
        public override string ToString()
        {
            var logStringBuilder = new StringBuilder();
            logStringBuilder.Append(" FwVer:" + FwVer);
            logStringBuilder.Append(" WifiStngs:" + WifiStngs);
            logStringBuilder.Append(" GatewayParameters:" + GatewayParameters);
            logStringBuilder.Append(" Ipv4Interfaces:" + Ipv4Interfaces);
            logStringBuilder.Append(" GatewayRsiModeConfig:" + GatewayRsiModeConfig);
            logStringBuilder.Append(" GatewayIpModeConfig:" + GatewayIpModeConfig);

            return logStringBuilder.ToString();
        }
    }
}
