/*
 * Data contract holding a company's ID and description, written in that order.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwCompany
    {
        [DataMember(IsRequired = false, Order = 0)]
        public string CompanyID { get; set; }
        [DataMember(IsRequired = false, Order = 1)]
        public string Description { get; set; }
    }
}
