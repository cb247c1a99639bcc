using System;

namespace Solrovia.Gms.EventDispatching
{
    /// <summary>
    /// A GMS alarm as the publisher hands it to listeners: the 22-byte alarm data record
    /// (BC, FC, A1, A2, Port, D1 ... D17) followed by console, event number (big-endian),
    /// priority, two user bytes and a spare byte, as the receiving side's GMS_LOGALM lays it out.
    /// </summary>
    [Serializable]
    public class GMS_ALMMSG : BytesArray
    {
        public static int MessageLen = 31;

        private byte[] m_buffer = new byte[MessageLen];

        public GMS_ALMMSG(byte[] buffer)
        {
            Array.Copy(buffer, m_buffer, MessageLen);
        }

        public byte FunctionCode
        {
            get { return m_buffer[1]; }
        }

        /// <summary>
        /// The site is the alarm's address, A1 the high byte and A2 the low byte.
        /// </summary>
        public short Site
        {
            get { return (short)((m_buffer[2] << 8) | m_buffer[3]); }
        }

        public byte Priority
        {
            get { return m_buffer[27]; }
        }

        public byte[] ToByteArray()
        {
            return (byte[])m_buffer.Clone();
        }
    }

    /// <summary>
    /// Cardholder data change and card access events travel as records the publisher forwards
    /// unchanged; a listener gets the record's bytes.
    /// </summary>
    [Serializable]
    public class GMS_CARDHOLDER_DATA_CHANGE_EVENT : BytesArray
    {
        private byte[] m_buffer;

        public GMS_CARDHOLDER_DATA_CHANGE_EVENT(byte[] buffer)
        {
            m_buffer = (byte[])buffer.Clone();
        }

        public byte[] ToByteArray()
        {
            return (byte[])m_buffer.Clone();
        }
    }

    [Serializable]
    public class GMS_CARDACCESS_EVENT : BytesArray
    {
        private byte[] m_buffer;

        public GMS_CARDACCESS_EVENT(byte[] buffer)
        {
            m_buffer = (byte[])buffer.Clone();
        }

        public byte[] ToByteArray()
        {
            return (byte[])m_buffer.Clone();
        }
    }

    /// <summary>
    /// The filters a listener has set, handed out through IListener.Filter; no code here reads
    /// their members.
    /// </summary>
    [Serializable]
    public class EventFiltersCollection
    {
    }
}
