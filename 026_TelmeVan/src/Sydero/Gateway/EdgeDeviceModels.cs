/*SWK-7499: Create models to match Sydero gateway JSON response*/
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    public class EdgeDeviceStateWrapper
    {
        public string SerialNumber { get; set; }

        public EdgeDeviceState DeviceState { get; set; }

        public bool IsLockOnline{ get; set; }

        public bool IsGatewayOnline { get; set; }
    }

    #region EdgeDeviceLinkList

    /// <summary>
    /// Each DataMember Name below is the JSON key its property maps to, and Order fixes where that
    /// key falls when the object is written.
    /// </summary>
    [DataContract]
    public class EdgeDeviceLinkList
    {
        /// <summary>
        /// A new instance starts with an empty list, so code that creates one can enumerate
        /// LinkList without a null check. DataContractSerializer does not run constructors when it
        /// deserializes, so a payload without linkList can still leave the property null, and
        /// Equals allows for that.
        /// </summary>
        public EdgeDeviceLinkList()
        {
            LinkList = new List<EdgeDeviceLinkInfo>();
        }

        [DataMember(Name ="linkList", Order =1)]
        public IEnumerable<EdgeDeviceLinkInfo> LinkList { get; set; }

        /// <summary>
        /// Compares two link lists as unordered collections keyed by DeviceId. Null on both sides
        /// is equal, and null on one side or a different count is unequal. Otherwise each link here
        /// must find a partner in the other list with the same DeviceId that passes
        /// EdgeDeviceLinkInfo.Equals. This overloads rather than overrides object.Equals, so
        /// dictionaries, HashSet and object-typed calls still use reference equality.
        /// </summary>
        public bool Equals(EdgeDeviceLinkList edgeDeviceLinkListToCompare)
        {
            if(edgeDeviceLinkListToCompare== null)
            {
                return false;
            }
            if(this.LinkList == null&& edgeDeviceLinkListToCompare.LinkList == null)
            {
                return true;
            }
            else if(this.LinkList == null || edgeDeviceLinkListToCompare.LinkList == null)
            {
                return false;
            }
            else if (this.LinkList.Count()!= edgeDeviceLinkListToCompare.LinkList.Count())
            {
                return false;
            }
            else
            {
                foreach(var link in this.LinkList)
                {
                    // Only the first link with a matching DeviceId is used, and two null DeviceIds
                    // match each other. With duplicates the check is one-sided: this list [A, A]
                    // and the other list [A, B] both count 2, both A entries find the other's A,
                    // and B is never visited. The result is then true if the A links agree. Each
                    // lookup rescans the other list, so the loop does about n² comparisons.
                    var linkToCompare = edgeDeviceLinkListToCompare.LinkList.FirstOrDefault(x => x.DeviceId == link.DeviceId);
                    if(linkToCompare == null)
                    {
                        return false;
                    }
                    if (!link.Equals(linkToCompare))
                    {
                        return false;
                    }
                }
                return true;
            }
        }
    }

    [DataContract]
    public class EdgeDeviceLinkInfo
    {
        [DataMember(Name = "linkId",Order =1)]
        public string LinkId { get; set; }

        [DataMember(Name = "linkCommStatus",Order =2)]
        public string LinkCommStatus { get; set; }

        [DataMember(Name = "deviceName", Order = 3)]
        public string DeviceName { get; set; }

        [DataMember(Name = "modelType", Order = 4)]
        public string ModelType { get; set; }

        [DataMember(Name = "deviceId", Order = 5)]
        public string DeviceId { get; set; }

        [DataMember(Name = "macAddr", Order = 6)]
        public string MacAddr { get; set; }

        [DataMember(Name = "macType", Order = 7)]
        public string MacType { get; set; }

        [DataMember(Name = "battV", Order = 8)]
        public BatteryInfo BattV { get; set; }

        /// <summary>
        /// String fields compare with ==, which is ordinal and case-sensitive, and two nulls match.
        /// BattV counts only when this instance has one. With this.BattV null, the other side's
        /// BattV is ignored. So a.Equals(b) can be true while b.Equals(a) is false when only b
        /// carries battery data, because BatteryInfo.Equals returns false for null.
        /// </summary>
        public bool Equals(EdgeDeviceLinkInfo edgeDeviceLinkInfoToCompare)
        {
            if(edgeDeviceLinkInfoToCompare==null)
            {
                return false;
            }
            var result= (this.BattV == null)
                ? (this.LinkId== edgeDeviceLinkInfoToCompare.LinkId &&
                this.LinkCommStatus == edgeDeviceLinkInfoToCompare.LinkCommStatus &&
                this.DeviceName == edgeDeviceLinkInfoToCompare.DeviceName &&
                this.ModelType == edgeDeviceLinkInfoToCompare.ModelType &&
                this.DeviceId == edgeDeviceLinkInfoToCompare.DeviceId &&
                this.MacAddr == edgeDeviceLinkInfoToCompare.MacAddr &&
                this.MacType == edgeDeviceLinkInfoToCompare.MacType)
                : (this.LinkId == edgeDeviceLinkInfoToCompare.LinkId &&
                this.LinkCommStatus == edgeDeviceLinkInfoToCompare.LinkCommStatus &&
                this.DeviceName == edgeDeviceLinkInfoToCompare.DeviceName &&
                this.ModelType == edgeDeviceLinkInfoToCompare.ModelType &&
                this.DeviceId == edgeDeviceLinkInfoToCompare.DeviceId &&
                this.MacAddr == edgeDeviceLinkInfoToCompare.MacAddr &&
                this.MacType == edgeDeviceLinkInfoToCompare.MacType &&
                this.BattV.Equals(edgeDeviceLinkInfoToCompare.BattV));
            return result;
        }

        /// <summary>
        /// Builds one line of labelled fields, each prefixed by a space. Null strings concatenate
        /// as empty text. BattV is expanded through BatteryInfo.ToString, or left blank when
        /// absent.
        /// </summary>
        public override string ToString()
        {
            var sb = new StringBuilder();

            sb.Append(" LinkId:" + LinkId);
            sb.Append(" LinkCommStatus:" + LinkCommStatus);
            sb.Append(" DeviceName:" + DeviceName);
            sb.Append(" ModelType:" + ModelType);
            sb.Append(" DeviceId:" + DeviceId);
            sb.Append(" MacAddr:" + MacAddr);
            sb.Append(" MacType:" + MacType);
            var battVStringValue = BattV != null ? BattV.ToString():string.Empty;
            sb.Append(" BattV:" + battVStringValue);
            
            return sb.ToString();
        }
        
    }
    #endregion

    #region EdgeDeviceAudits
    [DataContract]
    public class EdgeDeviceAudits
    {
        /// <summary>
        /// A new instance starts with an empty Audits list, but deserializing a payload with no
        /// audits key can leave the property null.
        /// </summary>
        public EdgeDeviceAudits()
        {
            Audits = new List<EdgeDeviceAudit>();
        }

        [DataMember(Name = "linkId", Order = 1)]
        public string LinkId { get; set; }

        [DataMember(Name = "audits", Order = 2)]
        public IEnumerable<EdgeDeviceAudit> Audits { get; set; }

    }

    [DataContract]
    public class EdgeDeviceAudit
    {
        /// <summary>
        /// The JSON key event binds to EventId, and Time stays a raw string with no parsing here.
        /// </summary>
        [DataMember(Name = "event", Order = 1)]
        public string EventId { get; set; }

        [DataMember(Name = "time", Order = 2)]
        public string Time { get; set; }
    }
    #endregion
    #region credential

    [DataContract]
    public class Credential
    {
        /// <summary>
        /// The short JSON keys usr and pwd bind to the longer property names, and both values are
        /// held as plain strings.
        /// </summary>
        [DataMember(Name = "usr", Order = 1)]
        public string GatewayUserName { get; set; }

        [DataMember(Name = "pwd", Order = 2)]
        public string GatewayPassword { get; set; }
    }
    #endregion

    #region EdgeDeviceParams

    [DataContract]
    public class EdgeDeviceParams
    {

        [DataMember(Name = "linkId", Order = 1)]
        public string LinkId { get; set; }

        [DataMember(Name = "config", Order = 2)]
        public EdgeDeviceConfig Config { get; set; }
    }

    /// <summary>
    /// Groups the nested sections found under the config key of EdgeDeviceParams. Any section
    /// missing from the payload stays null.
    /// </summary>
    [DataContract]
    public class EdgeDeviceConfig
    {
        [DataMember(Name = "battV", Order = 1)]
        public BatteryInfo BattV { get; set; }

        [DataMember(Name = "fwVer", Order = 2)]
        public EdgeDeviceFirmwareVersion FwVer { get; set; }

        [DataMember(Name = "wifiStngs", Order = 3)]
        public EdgeDeviceWifiSettings WifiStngs { get; set; }

        [DataMember(Name = "lockPrmtrs", Order = 4)]
        public EdgeDeviceParameters LockPrmtrs { get; set; }


        [DataMember(Name = "rsiPrmtrs", Order = 5)]
        public EdgeDeviceRsiPrmtrs RsiPrmtrs { get; set; }


        [DataMember(Name = "rdrPrmtrs", Order = 6)]
        public EdgeDeviceReaderParameters RdrPrmtrs { get; set; }


    }

    /// <summary>
    /// Keys such as daysInUse, relock and doorProp are int, so their JSON values must be numbers
    /// that fit Int32. All date, time and version values are kept as unparsed strings.
    /// </summary>
    [DataContract]
    public class EdgeDeviceParameters
    {
        [DataMember(Name = "name", Order = 1)]
        public string Name { get; set; }

        [DataMember(Name = "mdl", Order = 2)]
        public string Mdl { get; set; }

        [DataMember(Name = "type", Order = 3)]
        public string Type { get; set; }

        [DataMember(Name = "lckMode", Order = 4)]
        public string LckMode { get; set; }

        [DataMember(Name = "lckSn", Order = 5)]
        public string LckSn { get; set; }

        [DataMember(Name = "mainSn", Order = 6)]
        public string MainSn { get; set; }

        [DataMember(Name = "hwVer", Order = 7)]
        public string HwVer { get; set; }

        [DataMember(Name = "daysInUse", Order = 8)]
        public int DaysInUse { get; set; }

        [DataMember(Name = "mfgDt", Order = 9)]
        public string MfgDt { get; set; }

        [DataMember(Name = "relock", Order = 10)]
        public int Relock { get; set; }

        [DataMember(Name = "doorProp", Order = 11)]
        public int DoorProp { get; set; }

        [DataMember(Name = "ada", Order = 12)]
        public int Ada { get; set; }

        [DataMember(Name = "firstManIn", Order = 13)]
        public int FirstManIn { get; set; }

        [DataMember(Name = "dstEnable", Order = 14)]
        public int DstEnable { get; set; }

        [DataMember(Name = "dstStart", Order = 15)]
        public string DstStart { get; set; }

        [DataMember(Name = "dstEnd", Order = 16)]
        public string DstEnd { get; set; }

        [DataMember(Name = "battFail", Order = 17)]
        public string BattFail { get; set; }

        [DataMember(Name = "rtcTime", Order = 18)]
        public string RtcTime { get; set; }

        [DataMember(Name = "dbDwnldTm", Order = 19)]
        public string DbDwnldTm { get; set; }

        [DataMember(Name = "fwUrl", Order = 20)]
        public string FwUrl { get; set; }

        [DataMember(Name = "fwDwnLdTm", Order = 21)]
        public string FwDwnLdTm { get; set; }

        [DataMember(Name = "fwImpTm", Order = 22)]
        public string FwImpTm { get; set; }
    }

    /// <summary>
    /// Holds per-component version strings exactly as received, with no parsing or comparison here.
    /// </summary>
    [DataContract]
    public class EdgeDeviceFirmwareVersion
    {
        [DataMember(Name = "lock", Order = 1)]
        public string Lock { get; set; }

        [DataMember(Name = "main", Order = 2)]
        public string Main { get; set; }

        [DataMember(Name = "mainBl", Order = 3)]
        public string MainBl { get; set; }

        [DataMember(Name = "credRdr", Order = 4)]
        public string CredRdr { get; set; }

        [DataMember(Name = "credRdrBl", Order = 5)]
        public string CredRdrBl { get; set; }

        [DataMember(Name = "ble", Order = 6)]
        public string Ble { get; set; }

        [DataMember(Name = "wifi", Order = 7)]
        public string Wifi { get; set; }

        [DataMember(Name = "macAdr", Order = 8)]
        public string MacAdr{ get; set; }

    }

    [DataContract]
    public class BatteryInfo
    {
        [DataMember(Name = "main", Order = 1)]
        public string Main { get; set; }

        [DataMember(Name = "li", Order = 2)]
        public string Lithium { get; set; }

        /// <summary>
        /// Compares both readings ordinally and case-sensitively, so "A" and "a" differ while two
        /// nulls match. A null argument gives false.
        /// </summary>
        public bool Equals(BatteryInfo batteryInfoToCompare)
        {
            if(batteryInfoToCompare ==null)
            {
                return false;
            }
            return string.Equals(this.Main, batteryInfoToCompare.Main, StringComparison.Ordinal) &&
                string.Equals(this.Lithium, batteryInfoToCompare.Lithium, StringComparison.Ordinal);
        }

        /// <summary>
        /// Produces " Main:&lt;main&gt; Lithium:&lt;li&gt;", with nulls rendered as empty text.
        /// EdgeDeviceLinkInfo.ToString embeds this after its BattV label.
        /// </summary>
        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.Append(" Main:" + Main);
            sb.Append(" Lithium:" + Lithium);
            return sb.ToString();
        }
    }

    [DataContract]
    public class CurrentLockStatus
    {
        [DataMember(Name = "currentLockState", Order = 1)]
        public string CurrentLockState { get; set; }

        /// <summary>
        /// Instance overload that compares the state strings ordinally. Like the other Equals
        /// methods here, it does not override object.Equals.
        /// </summary>
        public bool Equals(CurrentLockStatus currentLockStatusToCompare)
        {
            if (currentLockStatusToCompare == null)
            {
                return false;
            }
            return string.Equals(CurrentLockState, currentLockStatusToCompare.CurrentLockState, StringComparison.Ordinal);
        }
        /// <summary>
        /// Comparer for LINQ and collections that need both equality and hashing. Two instances are
        /// equal if they are the same reference, or if they have the same exact runtime type and
        /// equal state strings; null equals only null. GetHashCode returns 0 for a null state, so
        /// all null-state instances share one bucket, but it throws if obj itself is null.
        /// </summary>
        private sealed class CurrentLockStatusEqualityComparer : IEqualityComparer<CurrentLockStatus>
        {
            public bool Equals(CurrentLockStatus x, CurrentLockStatus y)
            {
                if (ReferenceEquals(x, y)) return true;
                if (ReferenceEquals(x, null)) return false;
                if (ReferenceEquals(y, null)) return false;
                if (x.GetType() != y.GetType()) return false;
                return string.Equals(x.CurrentLockState, y.CurrentLockState);
            }

            public int GetHashCode(CurrentLockStatus obj)
            {
                return (obj.CurrentLockState != null ? obj.CurrentLockState.GetHashCode() : 0);
            }
        }

        /// <summary>
        /// Single shared instance of the private comparer. For example,
        /// statuses.Distinct(CurrentLockStatus.EqualityComparer) keeps one entry per distinct state
        /// string.
        /// </summary>
        public static IEqualityComparer<CurrentLockStatus> EqualityComparer { get; } = new CurrentLockStatusEqualityComparer();

    }
    #endregion
}
