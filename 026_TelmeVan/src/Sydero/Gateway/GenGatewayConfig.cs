/*
 * Bundles a gateway's general configuration as ten string members in one data contract: device
 * name, host protocol, SSH setting, clock and daylight-saving values, and three firmware-related
 * values, each serialized under the name and position given by its DataMember attribute.
 */
namespace TelmeVan.Sydero.Gateway
{
    using System.Runtime.Serialization;

    [DataContract]
    public class GenGatewayConfig
    {
        [DataMember(Name = "deviceName", Order = 1)]
        public string DeviceName { get; set; }

        [DataMember(Name = "hostProtocol", Order = 2)]
        public string HostProtocol { get; set; }

        [DataMember(Name = "sshEnable", Order = 3)]
        public string SshEnable { get; set; }

        [DataMember(Name = "rtcTime", Order = 4)]
        public string RtcTime { get; set; }

        /// <summary>
        /// Unlike GatewayTime, where dstEnable is a byte, this contract carries the value as a
        /// string.
        /// </summary>
        [DataMember(Name = "dstEnable", Order = 5)]
        public string DstEnable { get; set; }

        [DataMember(Name = "dstStart", Order = 6)]
        public string DstStart { get; set; }

        [DataMember(Name = "dstEnd", Order = 7)]
        public string DstEnd { get; set; }

        [DataMember(Name = "fwurl", Order = 8)]
        public string Fwurl { get; set; }

        [DataMember(Name = "fwDwnldTm", Order = 9)]
        public string FwDwnldTm { get; set; }

        [DataMember(Name = "fwImplTm", Order = 10)]
        public string FwImplTm { get; set; }
    }
}
