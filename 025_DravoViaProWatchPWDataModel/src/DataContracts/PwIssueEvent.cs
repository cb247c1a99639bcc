/*
 * Carries an event message tied to a hardware ID as a WCF data contract: a timestamp, a
 * pwEventMessageType, message text and a card number. All members use default DataMember settings,
 * so they go out alphabetically and nulls are sent as nil elements.
 */
using System.Runtime.Serialization;
using System;
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwIssueEvent
    {
        private string m_szHardwareID;
        private System.DateTime m_EventDate;
        private pwEventMessageType m_EventType;
        private string m_szEventMessage;
        private string m_szCardNumber;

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
        public System.DateTime EventDate
        {
            get
            {
                return m_EventDate;
            }
            set
            {
                m_EventDate = value;
            }
        }
        [DataMember()]
        public pwEventMessageType EventType
        {
            get
            {
                return m_EventType;
            }
            set
            {
                m_EventType = value;
            }
        }
        /// <summary>
        /// The wire name is Message while the backing field is m_szEventMessage; clients see only
        /// the property name.
        /// </summary>
        [DataMember()]
        public string Message
        {
            get
            {
                return m_szEventMessage;
            }
            set
            {
                m_szEventMessage = value;
            }
        }
        /// <summary>
        /// CardNumber is text, so its value passes through exactly as given, with no numeric
        /// parsing.
        /// </summary>
        [DataMember()]
        public string CardNumber
        {
            get
            {
                return m_szCardNumber;
            }
            set
            {
                m_szCardNumber = value;
            }
        }
    }
}
