/*
 * Serializable transaction type adding a MonitorDefault flag to IDBaseObject.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDTransactionType : IDBaseObject
    {
        [DataMember]
        public bool MonitorDefault { get; set; }
    }
}
