/*
 * Records a gateway's firmware version strings and its two MAC addresses as a data contract, and
 * formats them for logging.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayFirmwareVersion
    {
        [DataMember(Name = "main", Order = 1)]
        public string Main { get; set; }

        [DataMember(Name = "ble2", Order = 2)]
        public string Ble2 { get; set; }

        [DataMember(Name = "mainBl", Order = 3)]
        public string MainBl { get; set; }

        [DataMember(Name = "macAdr", Order = 4)]
        public string MacAdr { get; set; }

        [DataMember(Name = "ethernetMacAdr", Order = 5)]
        public string EthernetMacAdr { get; set; }

        /// <summary>
        /// Builds " Main:x Ble2:y ..." in declaration order. Because string concatenation turns
        /// null into an empty string, a missing value leaves just its label, for example " Ble2:"
        /// when Ble2 is null.
        /// </summary>
        public override string ToString()
        {
            var logStringBuilder = new StringBuilder();
            logStringBuilder.Append(" Main:" + Main);
            logStringBuilder.Append(" Ble2:" + Ble2);
            logStringBuilder.Append(" MainBl:" + MainBl);
            logStringBuilder.Append(" MacAdr:" + MacAdr);
            logStringBuilder.Append(" EthernetMacAdr:" + EthernetMacAdr);

            return logStringBuilder.ToString();
        }
    }
}
