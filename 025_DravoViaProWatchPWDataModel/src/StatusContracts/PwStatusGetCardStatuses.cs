/*
 * Returns a list of PwCardStatus entries as a data contract that extends PwStatus, so the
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
    public class PwStatusGetCardStatuses : PwStatus
    {
        [DataMember]
        public List<PwCardStatus> CardStatuses;
    }
}
