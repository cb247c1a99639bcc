/*
 * Carries the outcome of handling an event as a WCF data contract: event identity and text, an
 * alarm state, hardware ID and category, a disposition timestamp, an integer of processing flags,
 * the acting user and workstation, plus a wait setting. Every member is a DataMember with default
 * settings. All members are therefore written in alphabetical order, nulls are written as nil
 * elements, and absent members deserialize to their defaults.
 */
using System.Runtime.Serialization;
using System;
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwEventDisposition
    {
        /// <summary>
        /// Unlike the rest of the class these are public fields, which DataContractSerializer
        /// handles the same way as properties; they mirror the two fields of PwWaitParam, but the
        /// code shows no link between the types.
        /// </summary>
        [DataMember()]
        public bool WaitIndefinitelyFlag;
        /// <summary>
        /// WaitTime is a long with no unit or range enforced here, and nothing in this class ties
        /// its value to WaitIndefinitelyFlag.
        /// </summary>
        [DataMember()]
        public long WaitTime;

        private string m_szEventID;
        private string m_szEventDesc;
        private int m_nEventCode;
        private pwAlarmState m_nAlarmState;
        private string m_szEventTypeID;
        private string m_szEventTypeDesc;
        private string m_szHardwareID;
        private PwDeviceType.pwCategory m_pwHardwareType;
        private System.DateTime m_pwDispositionDate;
        private int m_nEventProcessingFlags;
        private PwUser m_pwUser;
        private PwWorkstation m_pwWorkstation;

        [DataMember()]
        public string EventID
        {
            get
            {
                return m_szEventID;
            }
            set
            {
                m_szEventID = value;
            }
        }
        [DataMember()]
        public string EventDesc
        {
            get
            {
                return m_szEventDesc;
            }
            set
            {
                m_szEventDesc = value;
            }
        }
        [DataMember()]
        public int EventCode
        {
            get
            {
                return m_nEventCode;
            }
            set
            {
                m_nEventCode = value;
            }
        }
        /// <summary>
        /// DataContractSerializer writes enum members by name, so the wire form of AlarmState
        /// depends on pwAlarmState's member names rather than their numbers.
        /// </summary>
        [DataMember()]
        public pwAlarmState AlarmState
        {
            get
            {
                return m_nAlarmState;
            }
            set
            {
                m_nAlarmState = value;
            }
        }

        [DataMember()]
        public string EventTypeID
        {
            get
            {
                return m_szEventTypeID;
            }
            set
            {
                m_szEventTypeID = value;
            }
        }
        [DataMember()]
        public string EventTypeDesc
        {
            get
            {
                return m_szEventTypeDesc;
            }
            set
            {
                m_szEventTypeDesc = value;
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

        [DataMember()]
        public System.DateTime DispositionDate
        {
            get
            {
                return m_pwDispositionDate;
            }
            set
            {
                m_pwDispositionDate = value;
            }
        }

        /// <summary>
        /// EventProcessingFlags is carried as a raw int; this class gives its bits no meaning and
        /// passes the value through unchanged.
        /// </summary>
        [DataMember()]
        public int EventProcessingFlags
        {
            get
            {
                return m_nEventProcessingFlags;
            }
            set
            {
                m_nEventProcessingFlags = value;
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
    }
}
