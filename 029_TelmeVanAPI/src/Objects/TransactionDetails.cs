using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    /// <summary>
    /// One live transaction as the TransactionAPI hands it to its subscribers: the values that its
    /// TransactionEvent operation is given.
    /// </summary>
    [DataContract]
    public class TransactionDetails
    {
        [DataMember]
        public long TransactionId { get; set; }
        [DataMember]
        public short TransactionTypeId { get; set; }
        [DataMember]
        public short SourceTypeId { get; set; }
        [DataMember]
        public short TransactionCode { get; set; }
        [DataMember]
        public long CardNumber { get; set; }
        [DataMember]
        public DateTime TransactionTime { get; set; }
        [DataMember]
        public DateTime GmtTime { get; set; }
    }
}
