using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    /// <summary>
    /// A card status code with its description.
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwCardStatusDesc
    {
        [DataMember]
        public string StatusCode { get; set; }

        [DataMember]
        public string Description { get; set; }
    }
}
