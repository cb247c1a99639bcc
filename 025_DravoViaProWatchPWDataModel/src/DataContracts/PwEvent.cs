/*
 * Carries one event record across the service boundary as a WCF data contract, in which every
 * public property is a DataMember that DataContractSerializer writes and reads by property name.
 * It holds identifying and descriptive text, two timestamps, numeric codes, alarm and return
 * flags, the hardware ID and category, and nested contracts for the logical device, card, badge,
 * user and workstation. No member sets Order, IsRequired or EmitDefaultValue. Members therefore go
 * on the wire in alphabetical order, null references are written as nil elements, and a member
 * missing from incoming XML keeps its type's default.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    /// <summary>
    /// The namespace string is part of the XML contract shared by every type in these files;
    /// changing it here alone leaves this type's elements unreadable to a peer that still uses the
    /// old one.
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwEvent
    {
        private string m_szEventID;
        /// <summary>
        /// EventDate is backed by m_PWEventDate and SystemDate by m_DBMSEventDate; an unset
        /// DateTime stays at DateTime.MinValue and is still serialized, because nothing here
        /// suppresses default values.
        /// </summary>
        private System.DateTime m_PWEventDate;
        private System.DateTime m_DBMSEventDate;
        private string m_szEventDesc;
        private string m_szEventTypeID;
        private string m_szEventTypeDesc;
        private int m_nEventCode;
        private int m_nThreatLevel;
        private int m_nRollover;
        private bool m_fIsAlarm;
        private bool m_fIsReturn;
        private PwLogDev m_logicalDevice;
        private string m_szHardwareID;
        private PwDeviceType.pwCategory m_pwHardwareType;
        private PwCard m_pwCard;
        private PwBadge m_pwBadge;
        private PwUser m_pwUser;
        private PwWorkstation m_pwWorkstation;
        private string m_szMessage;

        /// <summary>
        /// The wire name comes from the property, not the backing field, so renaming a field is
        /// invisible to clients while renaming a property breaks the contract.
        /// </summary>
        [DataMember()]
        public string EventID
        {
            get {
                return m_szEventID;
            }
            set {
                m_szEventID = value;
            }
        }
        
        [DataMember()]
        public System.DateTime EventDate
        {
            get {
                return m_PWEventDate;
            }
            set {
                m_PWEventDate = value;
            }
        }
        
        [DataMember()]
        public System.DateTime SystemDate
        {
            get {
                return m_DBMSEventDate;
            }
            set {
                m_DBMSEventDate = value;
            }
        }
        
        [DataMember()]
        public string EventDesc
        {
            get {
                return m_szEventDesc;
            }
            set {
                m_szEventDesc = value;
            }
        }
        
        [DataMember()]
        public string EventTypeID
        {
            get {
                return m_szEventTypeID;
            }
            set {
                m_szEventTypeID = value;
            }
        }
        
        [DataMember()]
        public string EventTypeDesc
        {
            get {
                return m_szEventTypeDesc;
            }
            set {
                m_szEventTypeDesc = value;
            }
        }
        
        /// <summary>
        /// EventCode, ThreatLevel and Rollover are plain ints with no range checks. A zero can be
        /// an explicit zero or a member that never arrived, since both deserialize the same way.
        /// </summary>
        [DataMember()]
        public int EventCode
        {
            get {
                return m_nEventCode;
            }
            set {
                m_nEventCode = value;
            }
        }
        
        [DataMember()]
        public int ThreatLevel
        {
            get {
                return m_nThreatLevel;
            }
            set {
                m_nThreatLevel = value;
            }
        }
        
        [DataMember()]
        public int Rollover
        {
            get {
                return m_nRollover;
            }
            set {
                m_nRollover = value;
            }
        }
        
        [DataMember()]
        public bool IsAlarm
        {
            get {
                return m_fIsAlarm;
            }
            set {
                m_fIsAlarm = value;
            }
        }
        
        [DataMember()]
        public bool IsReturn
        {
            get {
                return m_fIsReturn;
            }
            set {
                m_fIsReturn = value;
            }
        }

        /// <summary>
        /// Nested contracts are serialized inline as child elements; a null device, card, badge,
        /// user or workstation is written as a nil element rather than dropped.
        /// </summary>
        [DataMember()]
        public PwLogDev LogicalDevice
        {
            get {
                return m_logicalDevice;
            }
            set {
                m_logicalDevice = value;
            }
        }

        [DataMember()]
        public string HardwareID
        {
            get
            {
                return m_szHardwareID;
            }
            set
            {
                m_szHardwareID = value;
            }
        }

        [DataMember()]
        public PwDeviceType.pwCategory HardwareType
        {
            get
            {
                return m_pwHardwareType;
            }
            set
            {
                m_pwHardwareType = value;
            }
        }

        /// <summary>
        /// Badge is declared before Card, but with no Order set the serializer sorts members
        /// alphabetically, so source order here has no effect on the XML.
        /// </summary>
        [DataMember()]
        public PwBadge Badge
        {
            get
            {
                return m_pwBadge;
            }
            set
            {
                m_pwBadge = value;
            }
        }

        [DataMember()]
        public PwCard Card
        {
            get
            {
                return m_pwCard;
            }
            set
            {
                m_pwCard = value;
            }
        }

        [DataMember()]
        public PwUser User
        {
            get
            {
                return m_pwUser;
            }
            set
            {
                m_pwUser = value;
            }
        }

        [DataMember()]
        public PwWorkstation Workstation
        {
            get
            {
                return m_pwWorkstation;
            }
            set
            {
                m_pwWorkstation = value;
            }
        }
        
        [DataMember()]
        public string Message
        {
            get {
                return m_szMessage;
            }
            set {
                m_szMessage = value;
            }
        }
    }
}
