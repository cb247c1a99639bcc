/*
 * Returns a list of PwBadgeStatus entries as a data contract that extends PwStatus, so the
 * inherited status members are serialized with it.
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
    public class PwStatusGetBadgeStatuses : PwStatus
    {
        [DataMember]
        public List<PwBadgeStatus> BadgeStatuses;
    }
}
