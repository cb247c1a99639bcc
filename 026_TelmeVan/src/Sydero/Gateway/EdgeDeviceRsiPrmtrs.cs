/*
 * Carries an edge device's Rsi parameter set as a data contract. The timing and count members are
 * integers and the mode and flag members are strings, each bound to the wire key and Order in its
 * DataMember attribute. There is no behavior: values pass through exactly as the serializer fills
 * them.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    /// <summary>
    /// The integer members, such as RsiHrtbtTm, CacheMemBts and MaxCacheEntries, read as 0 when
    /// their keys are absent, while absent string members stay null.
    /// </summary>
    [DataContract]
    public class EdgeDeviceRsiPrmtrs
    {
        /// <summary>
        /// Order values run 1 through 20 with no gaps or repeats, which fixes the sequence the
        /// serializer writes members in. A new member needs its own Order to keep that sequence
        /// predictable.
        /// </summary>
        [DataMember(Name = "rsiHrtbtTm", Order = 1)]
        public int RsiHrtbtTm { get; set; }

        [DataMember(Name = "rsiRtryTm", Order = 2)]
        public int RsiRtryTm { get; set; }

        [DataMember(Name = "rsiSubqtDly", Order = 3)]
        public int RsiSubqtDly { get; set; }

        [DataMember(Name = "rsiFrstDly", Order = 4)]
        public int RsiFrstDly { get; set; }

        [DataMember(Name = "ipbLongPress", Order = 5)]
        public int IpbLongPress { get; set; }

        [DataMember(Name = "rsiCommFailSfMd", Order = 6)]
        public string RsiCommFailSfMd { get; set; }

        [DataMember(Name = "relockMethod", Order = 7)]
        public string RelockMethod { get; set; }

        [DataMember(Name = "cacheMemMd", Order = 8)]
        public string CacheMemMd { get; set; }

        [DataMember(Name = "pinReqMode", Order = 9)]
        public string PinReqMode { get; set; }

        [DataMember(Name = "cacheMemBts", Order = 10)]
        public int CacheMemBts { get; set; }

        [DataMember(Name = "maxCacheEntries", Order = 11)]
        public int MaxCacheEntries { get; set; }

        [DataMember(Name = "IpbOnlineCfg", Order = 12)]
        public string IpbOnlineCfg { get; set; }

        [DataMember(Name = "ipbOfflineCfg", Order = 13)]
        public string IpbOfflineCfg { get; set; }

        [DataMember(Name = "rsiApmType", Order = 14)]
        public int RsiApmType { get; set; }

        [DataMember(Name = "rsiRdrType", Order = 15)]
        public int RsiRdrType { get; set; }

        [DataMember(Name = "ipbLedBlink", Order = 16)]
        public string IpbLedBlink { get; set; }

        [DataMember(Name = "renInquiry", Order = 17)]
        public string RenInquiry { get; set; }

        [DataMember(Name = "clrCache", Order = 18)]
        public string ClrCache { get; set; }

        [DataMember(Name = "dnyAccs", Order = 19)]
        public string DnyAccs { get; set; }

        [DataMember(Name = "autoPrg", Order = 20)]
        public string AutoPrg { get; set; }
    }
}
