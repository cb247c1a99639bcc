/*
 * Carries a gateway's clock value and daylight-saving settings as a data contract, all as strings
 * except DstEnable.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayTime
    {
        [DataMember(Name = "rtcTime", Order = 1)]
        public string RtcTime { get; set; }

        /// <summary>
        /// DstEnable is a byte here, while GenGatewayConfig serializes the same wire name dstEnable
        /// as a string.
        /// </summary>
        [DataMember(Name = "dstEnable", Order = 2)]
        public byte DstEnable { get; set; }

        [DataMember(Name = "dstStart", Order = 3)]
        public string DstStart { get; set; }

        [DataMember(Name = "dstEnd", Order = 4)]
        public string DstEnd { get; set; }
    }
}
