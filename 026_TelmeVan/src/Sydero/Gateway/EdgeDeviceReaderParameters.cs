/*
 * Holds one edge device's reader parameters as a data contract. It is a flat set of members that a
 * data contract serializer reads and writes under the short wire names in each DataMember
 * attribute, in the listed Order. It has no logic, and every member except DaysInUse is a string
 * passed through as received.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    /// <summary>
    /// Only members marked DataMember take part in serialization. Renaming a C# property is
    /// harmless, but changing a Name breaks the match with the wire key, and changing an Order
    /// moves where the member is written.
    /// </summary>
    [DataContract]
    public class EdgeDeviceReaderParameters
    {
        [DataMember(Name = "bprEn", Order = 1)]
        public string BprEn { get; set; }

        /// <summary>
        /// DaysInUse is the one integer member, so a missing key leaves it at 0 rather than null.
        /// </summary>
        [DataMember(Name = "daysInUse", Order = 2)]
        public int DaysInUse { get; set; }

        [DataMember(Name = "sn", Order = 3)]
        public string Sn { get; set; }

        [DataMember(Name = "hwVer", Order = 4)]
        public string HwVer { get; set; }

        [DataMember(Name = "mfgDt", Order = 5)]
        public string MfgDt { get; set; }

        [DataMember(Name = "configCrdPrsntd", Order = 6)]
        public string ConfigCrdPrsntd { get; set; }

        [DataMember(Name = "proxConfHID", Order = 7)]
        public string ProxConfHid { get; set; }

        [DataMember(Name = "proxConfGECASI", Order = 8)]
        public string ProxConfGeCasi { get; set; }

        [DataMember(Name = "proxConfGE4001", Order = 9)]
        public string ProxConfGe4001 { get; set; }

        [DataMember(Name = "proxConfGE4002", Order = 10)]
        public string ProxConfGe4002 { get; set; }

        [DataMember(Name = "proxConfAWID", Order = 11)]
        public string ProxConfAwid { get; set; }

        [DataMember(Name = "iClsUID40b", Order = 12)]
        public string IclsUid40B { get; set; }

        [DataMember(Name = "uid14443", Order = 13)]
        public string Uid14443 { get; set; }

        [DataMember(Name = "mi14443", Order = 14)]
        public string Mi14443 { get; set; }

        [DataMember(Name = "mip14443", Order = 15)]
        public string Mip14443 { get; set; }

        [DataMember(Name = "noc14443", Order = 16)]
        public string Noc14443 { get; set; }

        [DataMember(Name = "uid15693", Order = 17)]
        public string Uid15693 { get; set; }

        [DataMember(Name = "iCls15693", Order = 18)]
        public string Icls15693 { get; set; }

        [DataMember(Name = "iClsFrmt", Order = 19)]
        public string IclsFrmt { get; set; }

        [DataMember(Name = "pivCnfg", Order = 20)]
        public string PivCnfg { get; set; }
    }
}
