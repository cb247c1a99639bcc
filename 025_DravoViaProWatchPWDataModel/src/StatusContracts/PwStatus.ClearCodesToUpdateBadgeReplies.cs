/*
 * Each class is a reply contract that inherits the shared members of PwStatus and adds only its
 * own payload, serialized by the data contract serializer under the StatusContracts namespace.
 * Payloads are either lists of data contract items, single objects, counters or strings.
 * PwStatusGetDeviceStatus carries values of the pwDeviceStatus enum, which travel as their
 * EnumMember text.
 */
using DravoVia.ProWatch.PWDataModel.DataContracts;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.StatusContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetClearCodesLD : PwStatus
    {
        /// <summary>
        /// This field has the same name as the field in PwStatusGetLogDevices but holds
        /// PwClearCodeLD items, so the reply type, not the element name, tells a client which list
        /// it is reading.
        /// </summary>
        [DataMember]
        public List<PwClearCodeLD> LogDevices;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetClearCode : PwStatus
    {
        [DataMember]
        public PwClearCode ClearCode;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetCompanies : PwStatus
    {
        [DataMember]
        public List<PwCompany> Companies;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetCoContacts : PwStatus
    {
        [DataMember]
        public List<PwCompanyContact> Contacts;
    }
        
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetDeviceStatus : PwStatus
    {
        /// <summary>
        /// Each value goes on the wire as its EnumMember Value text, so SECUREMODE is sent as
        /// "Secure Mode" rather than as 3 or as its C# name.
        /// </summary>
        [DataMember]
        public Dictionary<string, pwDeviceStatus> DeviceStatuses;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetDeviceStatusCount : PwStatus
    {
        /// <summary>
        /// The reply sends only the online and offline panel counters; it has no separate total
        /// field.
        /// </summary>
        [DataMember]
        public int PanelsOnlineCount;
        [DataMember]
        public int PanelsOfflineCount;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetEventsCount : PwStatus
    {
        [DataMember]
        public int EventsCount; // Total events count
        [DataMember]
        public int CriticalEventsCount;
        [DataMember]
        public int AckEventsCount;
        [DataMember]
        public int UnAckEventsCount;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetLogDevices : PwStatus
    {
        [DataMember]
        public List<PwLogDev> LogDevices;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetLogDeviceHardware : PwStatus
    {
        [DataMember]
        public List<PwLogDevHardware> LogDevHardware;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetPanels : PwStatus
    {
        [DataMember]
        public List<PwPanel> Panels;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetPartitions : PwStatus
    {
        [DataMember]
        public List<PwPartition> Partitions;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetPrograms : PwStatus
    {
        /// <summary>
        /// Unlike most replies here, this one carries a single PwPrograms object rather than a
        /// list.
        /// </summary>
        [DataMember]
        public PwPrograms Programs;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetSites : PwStatus
    {
        [DataMember]
        public List<PwSite> Sites;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetSiteSummary : PwStatus
    {
        /// <summary>
        /// The site and its summary rows are separate members, so a reply can carry the site even
        /// when SiteSummary is empty or null.
        /// </summary>
        [DataMember]
        public PwSite Site;

        [DataMember]
        public List<PwSiteSummary> SiteSummary;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetSubpanels : PwStatus
    {
        [DataMember]
        public List<PwSubpanel> Subpanels;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetTimeZones : PwStatus
    {
        [DataMember]
        public List<PwTimeZone> TimeZones;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetVersion : PwStatus
    {
        [DataMember]        
        public string ProWatchVersion;
        [DataMember]
        public string ProWatchBuild;
        [DataMember]
        public string DtuServiceVersion;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusQueryBadges : PwStatus
    {
        /// <summary>
        /// Without Order, the serializer writes these members alphabetically, putting Badges before
        /// QueryCount; Order 0 and 1 make QueryCount come first in the XML.
        /// </summary>
        [DataMember(Order = 0)]
        public int QueryCount;

        /// <summary>
        /// QueryCount is a separate integer and is not derived from this list, so a reader should
        /// not assume it equals Badges.Count.
        /// </summary>
        [DataMember(Order = 1)]
        public List<PwBadge> Badges;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusQueryCards : PwStatus
    {
        /// <summary>
        /// Order is used here for the same reason as in PwStatusQueryBadges: it keeps the count
        /// ahead of the Cards list on the wire.
        /// </summary>
        [DataMember(Order = 0)]
        public int QueryCount;

        [DataMember(Order = 1)]
        public List<PwCard> Cards;
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusUpdateBadge : PwStatus
    {
        /// <summary>
        /// This flag is sent with BadgeID so that a client can tell whether the update created a
        /// new badge or changed an existing one.
        /// </summary>
        [DataMember]
        public bool NewBadgeCreated;

        [DataMember]
        public string BadgeID;

        /// <summary>
        /// This list carries a status entry for each card the update touched.
        /// </summary>
        [DataMember]
        public List<PwStatusCard> CardStatus;
    }
}
