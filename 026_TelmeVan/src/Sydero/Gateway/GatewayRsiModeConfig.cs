/*
 * Holds a gateway's three RSI mode values as text under a data contract, with wire names and order
 * set by DataMember; ToString flattens them into one line.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayRsiModeConfig
    {
        [DataMember(Name = "rsdAddress", Order = 1)]
        public string RsdAddress { get; set; }

        [DataMember(Name = "lowDoor", Order = 2)]
        public string LowDoor { get; set; }

        [DataMember(Name = "highDoor", Order = 3)]
        public string HighDoor { get; set; }

        /// <summary>
        /// Example: RsdAddress "1", LowDoor null, HighDoor "8" gives " RsdAddress:1 LowDoor:
        /// HighDoor:8", since a null value concatenates as empty.
        /// </summary>
        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.Append(" RsdAddress:" + RsdAddress);
            sb.Append(" LowDoor:" + LowDoor);
            sb.Append(" HighDoor:" + HighDoor);
            return sb.ToString();
        }
    }
}
