/*
 * Describes an edge device's Wi-Fi settings as a data contract of nine string members, from Ssid
 * to IpDns. Each is written under the short key and Order set in its DataMember attribute, and
 * values pass through unchanged, with no checks or defaults.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class EdgeDeviceWifiSettings
    {
        [DataMember(Name = "ssid", Order = 1)]
        public string Ssid { get; set; }

        [DataMember(Name = "psswd", Order = 2)]
        public string Psswd { get; set; }

        [DataMember(Name = "usrNm", Order = 3)]
        public string UsrNm { get; set; }

        [DataMember(Name = "wifiSec", Order = 4)]
        public string WifiSec { get; set; }

        [DataMember(Name = "kyIndx", Order = 5)]
        public string KyIndx { get; set; }

        [DataMember(Name = "scrCnn", Order = 6)]
        public string ScrCnn { get; set; }

        [DataMember(Name = "dscvryTyp", Order = 7)]
        public string DscvryTyp { get; set; }

        [DataMember(Name = "altDNS", Order = 8)]
        public string AltDns { get; set; }

        [DataMember(Name = "ipDNS", Order = 9)]
        public string IpDns { get; set; }
    }
}
