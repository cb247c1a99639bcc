/*
 * Carries a gateway's general parameters as a data contract of sixteen string members, from
 * HostProtocol to FwImplTm, and renders all of them as a single log line. Every value, including
 * numeric-looking ones such as DaysInUse, stays a string, so no parsing or range check happens
 * here.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayParameters
    {
        [DataMember(Name = "hostProtocol", Order = 1)]
        public string HostProtocol { get; set; }

        [DataMember(Name = "deviceName", Order = 2)]
        public string DeviceName { get; set; }

        [DataMember(Name = "mdl", Order = 3)]
        public string Mdl { get; set; }

        [DataMember(Name = "mainSn", Order = 4)]
        public string MainSn { get; set; }

        [DataMember(Name = "mfgDt", Order = 5)]
        public string MfgDt { get; set; }

        [DataMember(Name = "hwVer", Order = 6)]
        public string HwVer { get; set; }

        /// <summary>
        /// Unlike the int member of the same name in EdgeDeviceReaderParameters, DaysInUse here is
        /// a string, so its value is kept as received without conversion.
        /// </summary>
        [DataMember(Name = "daysInUse", Order = 7)]
        public string DaysInUse { get; set; }

        [DataMember(Name = "gwUpTime", Order = 8)]
        public string GwUpTime { get; set; }

        [DataMember(Name = "rtcTime", Order = 9)]
        public string RtcTime { get; set; }

        [DataMember(Name = "sshEnable", Order = 10)]
        public string SshEnable { get; set; }

        [DataMember(Name = "dstEnable", Order = 11)]
        public string DstEnable { get; set; }

        [DataMember(Name = "dstStart", Order = 12)]
        public string DstStart { get; set; }

        [DataMember(Name = "dstEnd", Order = 13)]
        public string DstEnd { get; set; }

        [DataMember(Name = "fwurl", Order = 14)]
        public string Fwurl { get; set; }

        [DataMember(Name = "fwDwnldTm", Order = 15)]
        public string FwDwnldTm { get; set; }

        [DataMember(Name = "fwImplTm", Order = 16)]
        public string FwImplTm { get; set; }

        /// <summary>
        /// Appends all sixteen members in declaration order, each as a space-led "Label:value"
        /// pair, so the output starts with a space and nulls print as an empty value after their
        /// label. Appending is by hand, so a new member must be added here to appear in logs.
        /// </summary>
        public override string ToString()
        {
            var logStringBuilder = new StringBuilder();
            logStringBuilder.Append(" HostProtocol:" + HostProtocol);
            logStringBuilder.Append(" DeviceName:" + DeviceName);
            logStringBuilder.Append(" Mdl:" + Mdl);
            logStringBuilder.Append(" MainSn:" + MainSn);
            logStringBuilder.Append(" MfgDt:" + MfgDt);
            logStringBuilder.Append(" HwVer:" + HwVer);
            logStringBuilder.Append(" DaysInUse:" + DaysInUse);
            logStringBuilder.Append(" GwUpTime:" + GwUpTime);
            logStringBuilder.Append(" RtcTime:" + RtcTime);
            logStringBuilder.Append(" SshEnable:" + SshEnable);
            logStringBuilder.Append(" DstEnable:" + DstEnable);
            logStringBuilder.Append(" DstStart:" + DstStart);
            logStringBuilder.Append(" DstEnd:" + DstEnd);
            logStringBuilder.Append(" Fwurl:" + Fwurl);
            logStringBuilder.Append(" FwDwnldTm:" + FwDwnldTm);
            logStringBuilder.Append(" FwImplTm:" + FwImplTm);

            return logStringBuilder.ToString();
        }
    }
}
