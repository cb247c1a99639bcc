/*
 * Builds and parses queue messages made of a length-prefixed header followed by a payload. The
 * header's first byte holds the header length (2 plus the sender info), the second byte holds the
 * message type, and the rest is sender info. CreateQueueMessage joins the header bytes with the
 * payload's ToByteArray output. The byte[] constructors reverse this: they read the header, then
 * copy the remaining bytes into RawPayload. A message built for sending holds a BytesArray
 * payload, while a parsed message holds only raw bytes.
 */
using System;


namespace Solrovia.Gms.EventDispatching
{
    public class PublisherQueueMessageHeader
    {
        PublisherQueueMessage.PublisherQueueMessageType m_msgType;
        byte[] m_senderInfo;
        public PublisherQueueMessageHeader(PublisherQueueMessage.PublisherQueueMessageType msgType, byte[] senderInfo)
        {
            m_msgType = msgType;
            if (senderInfo != null)
            {
                m_senderInfo = senderInfo;
            }
            else
            {
                // Null sender info becomes a single zero byte, so a header built by this
                // constructor is three bytes long.
                m_senderInfo = new byte[1];
                m_senderInfo[0] = 0;
            }
        }
        public PublisherQueueMessageHeader(byte[] message)
        {
            byte len = message[0];
            m_msgType = (PublisherQueueMessage.PublisherQueueMessageType)message[1];
            // The length byte counts the two leading bytes. For example, a length of 5 gives three
            // sender bytes, copied from offsets 2 to 4.
            m_senderInfo = new byte[len - 2];
            System.Array.Copy(message, 2, m_senderInfo, 0, len - 2);
        }

        public int Length
        {
            get { return 2 + m_senderInfo.Length; }
        }
        public PublisherQueueMessage.PublisherQueueMessageType MessageType
        {
            get { return m_msgType; }
        }
        public byte[] GetBytes()
        {
            byte[] retVal = new byte[2 + m_senderInfo.Length];
            // For example, two sender bytes produce [4, type, s0, s1], and the parsing constructor
            // reads the 4 back as the header size.
            retVal[0] = (byte)(2 + m_senderInfo.Length);
            retVal[1] = (byte)m_msgType;
            System.Array.Copy(m_senderInfo, 0, retVal, 2, m_senderInfo.Length);
            return retVal;
        }
        public byte[] SenderInfo
        {
            get { return m_senderInfo; }
        }
    }

    /// <summary>
    /// A message is <HeaderSize><MessageType><MessageBody>
    /// </summary>
    public class PublisherQueueMessage
    {
        /// <summary>
        /// The value of this type is written as the header's second byte and cast back when a
        /// message is parsed.
        /// </summary>
        public enum PublisherQueueMessageType
        {
            _INIT_ = 0,                           //Never Sent, has to be 0 - the default of enum
            _GMS_EVENT_,
            _OPERATOR_ACTIONED_EVENT_,
            _OPERATOR_INACTIONED_EVENT_,
            _POINT_CALL_EVENT_,
            _CARDHOLDER_DATA_CHANGE_EVENT_,
            _CARDACCESS_EVENT_
        }
        PublisherQueueMessageHeader m_header;
        //Message content implements BytesArray
        BytesArray m_payload;
        /// <summary>
        /// Set only by the byte[] constructor; it stays null for messages built from a header and a
        /// payload.
        /// </summary>
        byte[] m_rawPayload;

        public static string IN_MSMQ_NAME_PUBLIC
        {
            get { return System.Environment.MachineName + "\\Solrovia_GMS_EventsPublisherQ"; }
        }

        public const string IN_MSMQ_NAME_PRIVATE = @".\Private$\Solrovia_GMS_EventsPublisherQ";

        public PublisherQueueMessage(PublisherQueueMessageHeader header, BytesArray payload)
        {
            if (header == null || payload == null)
            {
                throw new System.ApplicationException("Invalid argument in PublisherQueueMessage");
            }
            m_header = header;
            m_payload = payload;
        }
        public byte[] CreateQueueMessage()
        {
            byte[] h = m_header.GetBytes();
            byte[] data = m_payload.ToByteArray();
            byte[] retVal = new byte[h.Length + data.Length];
            System.Array.Copy(h, retVal, h.Length);
            System.Array.Copy(data, 0, retVal, h.Length, data.Length);
            return retVal;
        }
        public PublisherQueueMessage(byte[] completeMessage)
        {
            m_header = new PublisherQueueMessageHeader(completeMessage);
            // Everything after the header's length is payload. For example, a 10-byte message with
            // a 3-byte header leaves 7 payload bytes.
            m_rawPayload = new byte[completeMessage.Length - m_header.Length];
            System.Array.Copy(completeMessage, m_header.Length, m_rawPayload, 0, completeMessage.Length - m_header.Length);

        }
        public PublisherQueueMessageHeader Header
        {
            get { return m_header; }
        }

        public byte[] RawPayload
        {
            get { return m_rawPayload; }
        }
    }
}
