/*
 * Holds a gateway's Wi-Fi settings as six string members whose serialized names and order come
 * from the DataMember attributes; ToString prints them on one line with the password masked.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayWifiSettings    {

        [DataMember(Name = "wifiEnable", Order = 1)]
        public string WifiEnable { get; set; }

        [DataMember(Name = "ssid", Order = 2)]
        public string Ssid { get; set; }

        [DataMember(Name = "psswd", Order = 3)]
        public string Psswd { get; set; }

        [DataMember(Name = "usrNm", Order = 4)]
        public string UsrNm { get; set; }

        [DataMember(Name = "wifiSec", Order = 5)]
        public string WifiSec { get; set; }

        [DataMember(Name = "kyIndx", Order = 6)]
        public string KyIndx { get; set; }
        
        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.Append(" WifiEnable:" + WifiEnable);
            sb.Append(" Ssid:" + Ssid);
            // A non-empty password prints as "****"; a null or empty one passes through unchanged,
            // so " Psswd:" is followed by nothing and the output still shows whether a password is
            // set.
            sb.Append(" Psswd:" + (string.IsNullOrEmpty(Psswd) ? Psswd : "****"));
            sb.Append(" UsrNm:" + UsrNm);
            sb.Append(" WifiSec:" + WifiSec);
            sb.Append(" KyIndx:" + KyIndx);
            return sb.ToString();
        }
    }
}
