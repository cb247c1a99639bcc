/*
 * Returns a list of PwBadgeBlobs as a data contract that extends PwStatus, so the base status
 * members are serialized along with the list.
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
    public class PwStatusGetBadgeBlobs : PwStatus
    {
        [DataMember]
        public List<PwBadgeBlobs> BadgeBlobs;
    }
}
