/*
 * Data contract pairing a resource ID with its description, written by DataContractSerializer in
 * its own element order.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwBadgeFieldResource
    {
        [DataMember]
        public string ResourceID { get; set; }
        [DataMember]
        public string Description { get; set; }
    }
}
