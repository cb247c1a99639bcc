/*
 * Serializable pairing of a short SCP ID with a computer name.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDSCPComputer
    {
        [DataMember]
        public short SCP_ID { get; set; }
        [DataMember]
        public string ComputerName { get; set; }
    }
}
