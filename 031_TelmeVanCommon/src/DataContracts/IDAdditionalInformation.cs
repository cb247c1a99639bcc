/*
 * Serializable contract that names an extra piece of information by an ID plus the table and
 * column it is read from.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDAdditionalInformation
    {
        [DataMember]
        public int ID { get; set; }

        [DataMember]
        public string TableName { get; set; }

        [DataMember]
        public string ColumnName { get; set; }
    }
}
