using System;

namespace Solrovia.Gms.EventDispatching
{
    #region Utility Events

    [Serializable()]
    public class ALMMSG_FilterData
    {
        private Range[] m_priority;
        private Range[] m_sites;
        private Range[] m_functionCodes;

        public Range[] Priority
        {
            set { m_priority = value; }
            get { return m_priority; }
        }
        public Range[] Sites
        {
            set { m_sites = value; }
            get { return m_sites; }
        }
        public Range[] FunctionCodes
        {
            set { m_functionCodes = value; }
            get { return m_functionCodes; }
        }

        public ALMMSG_FilterData()
        {
        }

        public ALMMSG_FilterData(Range[] priority, Range[] sites, Range[] fc)
        {
            m_priority = priority;
            m_sites = sites;
            m_functionCodes = fc;
        }
        /// <summary>
        /// Produces "[p][s][f]", each holding "from,to" pairs; a null or empty set gives "[]", so
        /// an all-pass filter reads "[][][]".
        /// </summary>
        public string ToSerializedString()
        {
            System.Text.StringBuilder data = new System.Text.StringBuilder();
            data.Append("[");
            data.Append(Range.ToString(m_priority));
            data.Append("]");
            data.Append("[");
            data.Append(Range.ToString(m_sites));
            data.Append("]");
            data.Append("[");
            data.Append(Range.ToString(m_functionCodes));
            data.Append("]");
            return data.ToString();
        }

        /// <summary>
        /// See that a given priority is allowed by the filter
        /// </summary>
        /// <param name="priority">The priority</param>
        public bool ContainsPriority(Byte priority)
        {
            // A null set means no restriction on priority, while an empty array passes nothing.
            if (m_priority == null)
            {
                return true;
            }
            foreach (Range range in m_priority)
            {
                if (range.Contains(priority))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// See that a given site is allowed by the filter
        /// </summary>
        /// <param name="site">The site id</param>
        public bool ContainsSite(short site)
        {
            if (m_sites == null)
            {
                return true;
            }
            // Negative sites other than -1 are rejected; -1 is cast to 65535, so it passes only if
            // a range reaches 65535.
            if (site < 0 && site != -1)
                return false;
            foreach (Range range in m_sites)
            {
                if (range.Contains((ushort)site))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// See that a given function code is allowed by the filter
        /// </summary>
        /// <param name="fc">The code</param>
        public bool ContainsFC(Byte fc)
        {
            if (m_functionCodes == null)
            {
                return true;
            }
            foreach (Range range in m_functionCodes)
            {
                if (range.Contains(fc))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Merge another filter into this filter
        /// </summary>

        public void CombineWithOtherFilter(ALMMSG_FilterData otherFilterData)
        {
            // Merging widens this filter; a null set on either side means "pass all", so the
            // merged set is null whenever either filter's set is null.
            if (otherFilterData == null)
            {
                return;
            }

            if (otherFilterData.m_priority != null)
            {
                if (m_priority != null)
                {
                    // Both sets present: the union keeps every value either filter allowed.
                    m_priority = Range.MergeTwoSetsOfRanges(m_priority, otherFilterData.m_priority);
                }
                else
                {
                    m_priority = null;
                }
            }
            else
            {
                m_priority = null;
            }
            if (otherFilterData.m_sites != null)
            {
                if (m_sites != null)
                {
                    m_sites = Range.MergeTwoSetsOfRanges(m_sites, otherFilterData.m_sites);
                }
                else
                {
                    m_sites = null;
                }
            }
            else
            {
                m_sites = null;
            }
            if (otherFilterData.m_functionCodes != null)
            {
                if (m_functionCodes != null)
                {
                    m_functionCodes = Range.MergeTwoSetsOfRanges(m_functionCodes, otherFilterData.m_functionCodes);
                }
                else
                {
                    m_functionCodes = null;
                }
            }
            else
            {
                m_functionCodes = null;
            }
        }

    }

    public class ALMMSG_Filter
    {

        /// <summary>
        /// A null filter passes every event.
        /// </summary>
        public static bool Pass(GMS_ALMMSG eventInfo, ALMMSG_FilterData filterData)
        {
            if (filterData == null)
            {
                return true;
            }

            // go over criterias in the alarm
            return (
                     // See that the priority is in our range
                     filterData.ContainsPriority(eventInfo.Priority) &&
                     // See that the function code is in our range
                     filterData.ContainsFC(eventInfo.FunctionCode) &&
                     // See that the site is in our range.
                     // for alarm state messages ignore the site (Zoning change there is not filtered)
                     (
                     eventInfo.FunctionCode == 18 ||
                     eventInfo.FunctionCode == 19 ||
                     filterData.ContainsSite(eventInfo.Site))
                    );
        }
    }
    #endregion

    #region Operator action events

    /// <summary>
    /// OperatorActionedEventInfo
    /// </summary>
    [Serializable()]
    public class OperatorActionedEventInfo
    {
        private GMS_ALMMSG m_gmsAlarmMsg;

        #region object access methods

        public GMS_ALMMSG AlarmMsg
        {
            get { return m_gmsAlarmMsg; }
        }

        #endregion

        #region Constructors
        /// <summary>
        /// Creates the event info
        /// </summary>
        public OperatorActionedEventInfo(GMS_ALMMSG gmsAlarm)
        {
            m_gmsAlarmMsg = gmsAlarm;
        }

        /// <summary>
        /// Constructor from serial byte array (used in batches and incoming queue)
        /// </summary>
        public OperatorActionedEventInfo(Byte[] buffer)
        {
            m_gmsAlarmMsg = new GMS_ALMMSG(buffer);
        }
        #endregion
    }

    [Serializable()]
    public class OperatorActionedEventFilterData
    {
        ALMMSG_FilterData m_eventFilterData = null;

        #region object access methods

        public ALMMSG_FilterData FilterData
        {
            get { return m_eventFilterData; }
            set { m_eventFilterData = value; }
        }
        #endregion
        #region Constructors

        public OperatorActionedEventFilterData()
        {
        }

        public OperatorActionedEventFilterData(Range[] priority, Range[] sites, Range[] fc)
        {
            this.m_eventFilterData = new ALMMSG_FilterData(priority, sites, fc);
        }
        #endregion
        #region Methods

        public void CombineWithOtherFilter(OperatorActionedEventFilterData filterData)
        {
            // Assumes this filter's FilterData is set; a null m_eventFilterData here throws.
            if (filterData == null)
                return;
            this.m_eventFilterData.CombineWithOtherFilter(filterData.m_eventFilterData);
        }
        public string ToSerializedString()
        {
            return m_eventFilterData.ToSerializedString();
        }
        #endregion
    }

    public class OperatorActionedEventFilter
    {
        /// <summary>
        /// Filter enry point
        /// </summary>
        /// <param name="eventInfo">event to check if to pass</param>
        /// <param name="filterData">pass criteria to be evaluated against</param>
        /// <returns>true if the event should be passed to the outside world</returns>
        public static bool Pass(OperatorActionedEventInfo eventInfo, OperatorActionedEventFilterData filterData)
        {

            // Throws if filterData is null; only its inner FilterData may be null, which passes
            // everything.
            return ALMMSG_Filter.Pass(eventInfo.AlarmMsg, filterData.FilterData);
        }
    }
    #endregion

    #region operator inactioned events

    /// <summary>
    /// OperatorInactionedEventInfo
    /// </summary>
    [Serializable()]
    public class OperatorInactionedEventInfo
    {
        private GMS_ALMMSG m_gmsAlarmMsg;

        #region object access methods

        public GMS_ALMMSG AlarmMsg
        {
            get { return m_gmsAlarmMsg; }
        }

        #endregion

        #region Constructors
        /// <summary>
        /// Creates the event info
        /// </summary>
        public OperatorInactionedEventInfo(GMS_ALMMSG gmsAlarm)
        {
            m_gmsAlarmMsg = gmsAlarm;
        }

        /// <summary>
        /// Constructor from serial byte array (used in batches and incoming queue)
        /// </summary>
        public OperatorInactionedEventInfo(Byte[] buffer)
        {
            m_gmsAlarmMsg = new GMS_ALMMSG(buffer);
        }
        #endregion
    }

    [Serializable()]
    public class OperatorInactionedEventFilterData
    {
        ALMMSG_FilterData m_eventFilterData = null;

        #region object access methods

        public ALMMSG_FilterData FilterData
        {
            get { return m_eventFilterData; }
            set { m_eventFilterData = value; }
        }
        #endregion
        #region Constructors

        public OperatorInactionedEventFilterData()
        {
        }

        public OperatorInactionedEventFilterData(Range[] priority, Range[] sites, Range[] fc)
        {
            this.m_eventFilterData = new ALMMSG_FilterData(priority, sites, fc);
        }
        #endregion
        #region Methods

        public void CombineWithOtherFilter(OperatorInactionedEventFilterData filterData)
        {
            if (filterData == null)
                return;
            this.m_eventFilterData.CombineWithOtherFilter(filterData.m_eventFilterData);
        }
        public string ToSerializedString()
        {
            return m_eventFilterData.ToSerializedString();
        }
        #endregion
    }

    public class OperatorInactionedEventFilter
    {
        /// <summary>
        /// Filter enry point
        /// </summary>
        /// <param name="eventInfo">event to check if to pass</param>
        /// <param name="filterData">pass criteria to be evaluated against</param>
        /// <returns>true if the event should be passed to the outside world</returns>
        public static bool Pass(OperatorInactionedEventInfo eventInfo, OperatorInactionedEventFilterData filterData)
        {
            return ALMMSG_Filter.Pass(eventInfo.AlarmMsg, filterData.FilterData);
        }
    }
    #endregion

    #region Point call events

    [Serializable()]
    public class GMSCallInfo
    {
        private Byte m_callDestinationID;
        private String m_callDestinationText;

        public Byte ID
        {
            get { return m_callDestinationID; }
        }

        public String Text
        {
            get { return m_callDestinationText; }
        }
        /// <summary>
        /// Constructor - regular
        /// </summary>
        public GMSCallInfo(byte id, String text)
        {
            m_callDestinationID = id;
            m_callDestinationText = text;
        }

        /// <summary>
        /// Layout: byte 0 is the destination ID, the rest is UTF-16 text; an empty array throws, a
        /// one-byte array gives empty text.
        /// </summary>
        public GMSCallInfo(Byte[] bytes)
        {
            m_callDestinationID = bytes[0];
            byte[] aStr = new byte[bytes.Length - 1];
            System.Array.Copy(bytes, 1, aStr, 0, bytes.Length - 1);
            m_callDestinationText = (new System.Text.UnicodeEncoding()).GetString(aStr);
        }
    }

    /// <summary>
    /// PointCallInfo
    /// </summary>
    [Serializable()]
    public class PointCallEventInfo
    {
        private GMSCallInfo m_callInfo;
        private GMS_ALMMSG m_gmsAlarmMsg;

        #region object access methods
        public GMSCallInfo CallInfo
        {
            get { return m_callInfo; }
        }

        public GMS_ALMMSG AlarmMsg
        {
            get { return m_gmsAlarmMsg; }
        }

        #endregion

        #region Constructors
        /// <summary>
        /// Creates the event info
        /// </summary>
        public PointCallEventInfo(GMS_ALMMSG gmsAlarm, GMSCallInfo callInfo)
        {
            m_gmsAlarmMsg = gmsAlarm;
            m_callInfo = callInfo;
        }

        /// <summary>
        /// Constructor from serial byte array (used in batches and incoming queue)
        /// </summary>
        public PointCallEventInfo(Byte[] buffer)
        {
            m_gmsAlarmMsg = new GMS_ALMMSG(buffer);

            // The call info follows the fixed-length alarm message, so the buffer must be at least
            // MessageLen + 1 bytes long.
            byte[] bytes = new byte[buffer.Length - GMS_ALMMSG.MessageLen];
            System.Array.Copy(buffer, GMS_ALMMSG.MessageLen, bytes, 0, buffer.Length - GMS_ALMMSG.MessageLen);

            m_callInfo = new GMSCallInfo(bytes);
        }
        #endregion
    }

    [Serializable()]
    public class PointCallEventFilterData
    {
        public uint m_ID;
        public ALMMSG_FilterData m_eventFilterData;

        #region Constructors

        public PointCallEventFilterData()
        {
        }

        public PointCallEventFilterData(uint id, ALMMSG_FilterData eventFilterData)
        {
            m_ID = id;
            m_eventFilterData = eventFilterData;
        }
        #endregion
        public string ToSerializedString()
        {
            // Output is the ID alone, or "ID,[p][s][f]" when an alarm filter is present.
            System.Text.StringBuilder data = new System.Text.StringBuilder(m_ID.ToString());
            if (m_eventFilterData != null)
            {
                data.Append(",");
                data.Append(m_eventFilterData.ToSerializedString());
            }
            return data.ToString();
        }
    }

    public class PointCallEventFilter
    {
        /// <summary>
        /// Filter enry point
        /// </summary>
        /// <param name="eventInfo">event to check if to pass</param>
        /// <param name="filterData">pass criteria to be evaluated against</param>
        /// <returns>true if the event should be passed to the outside world</returns>
        public static bool Pass(PointCallEventInfo eventInfo, PointCallEventFilterData filterData)
        {
            // The call destination ID must match exactly; a null m_eventFilterData then passes the
            // alarm part.
            return filterData.m_ID == eventInfo.CallInfo.ID &&
                ALMMSG_Filter.Pass(eventInfo.AlarmMsg, filterData.m_eventFilterData);
        }
    }

    #endregion

    #region Client - Server property sharing objects

    [Serializable()]
    public class GMSEnvironmentInfo
    {
        public bool m_bActiveServer = false;
        public string m_GMSNetworkPath = "";
        public string m_GMSRootFolder = "";
        public string m_GMSSQLServer = "";
        public string m_GMSSQLDBName = "";
    }

    #endregion
}
