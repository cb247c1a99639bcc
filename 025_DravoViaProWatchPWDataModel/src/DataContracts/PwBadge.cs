/*
 * Defines the serialized form of a badge holder's name: three string members under the DTUService
 * data contract namespace.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    /// <summary>
    /// Badge Data Contract
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwBadge
    {
        /// <summary>
        /// DataContractSerializer only carries properties marked DataMember, so each name needs
        /// this attribute.
        /// </summary>
        [DataMember]
        public string LastName { get; set; }

        [DataMember]
        public string FirstName { get; set; }

        [DataMember]
        public string MiddleName { get; set; }
    }
}
