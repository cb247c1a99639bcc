/*
 * Returns the badge schema as a list of PwBadgeField entries, in a data contract that extends
 * PwStatus and so also carries its members.
 */
namespace DravoVia.ProWatch.PWDataModel.StatusContracts
{
    #region Usings

    using System.Collections.Generic;
    using System.Runtime.Serialization;

    using DataContracts;

    #endregion

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]

    // ReSharper disable once InconsistentNaming
    public class PwStatusGetBadgeSchema : PwStatus
    {
        [DataMember]
        public List<PwBadgeField> BadgeSchema;
    }
}
