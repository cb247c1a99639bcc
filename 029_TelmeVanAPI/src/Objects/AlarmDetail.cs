/*
 * Serializable alarm record with public setters and no logic. Numeric ids sit beside their display
 * text, followed by priority, instruction, acknowledgement, cardholder, hardware addressing and
 * transaction times.
 */
using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class AlarmDetail
    {
        #region Constructors

        public AlarmDetail() { }
        #endregion

        #region Properties
        /// <summary>
        /// The Alarm Identifier
        /// </summary>
        [DataMember]
        public long AlarmId { get; set; }
        /// <summary>
        /// The source type identifier
        /// </summary>
        [DataMember]
        public short SourceTypeId { get; set; }
        /// <summary>
        /// SourceType is the text for SourceTypeId, and TransactionType is the text for
        /// TransactionTypeId. Each pair is set separately, so nothing here keeps them in step.
        /// </summary>
        [DataMember]
        public string SourceType { get; set; }
        [DataMember]
        public short TransactionTypeId { get; set; }
        [DataMember]
        public string TransactionType { get; set; }
        [DataMember]
        public string TransactionDescription { get; set; }
        [DataMember]
        public string SourceName { get; set; }
        /// <summary>
        /// Priority is a reference with no default instance, so it serializes as null unless a
        /// caller assigns one.
        /// </summary>
        [DataMember]
        public AlarmPriority Priority { get; set; }
        [DataMember]
        public string Instruction { get; set; }
        /// <summary>
        /// These are non-nullable DateTime values, so any of them left unset holds
        /// DateTime.MinValue.
        /// </summary>
        [DataMember]
        public DateTime AckDate { get; set; }
        [DataMember]
        public DateTime AckGmtDate { get; set; }
        [DataMember]
        public string AckUser { get; set; }
        [DataMember]
        public long CardholderId { get; set; }
        [DataMember]
        public string CardholderName { get; set; }
        [DataMember]
        public long CardNumber { get; set; }
        /// <summary>
        /// ControllerId, SiteId, ChannelId and NamespaceId are Int16, the same width as the short
        /// ids the wrapper classes expose.
        /// </summary>
        [DataMember]
        public Int16 ControllerId { get; set; }
        [DataMember]
        public Int16 SiteId { get; set; }
        [DataMember]
        public Int16 ChannelId { get; set; }
        [DataMember]
        public Int16 NamespaceId { get; set; }
        [DataMember]
        public short SourceId { get; set; }
        [DataMember]
        public long TransactionId { get; set; }
        [DataMember]
        public DateTime GmtTime { get; set; }
        [DataMember]
        public DateTime TransactionTime { get; set; }
        #endregion    
    }
}
