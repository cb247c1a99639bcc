/*
 * Extends PwStatus with a single PwCard, so one card travels in the same response as the inherited
 * status members.
 */
namespace DravoVia.ProWatch.PWDataModel.StatusContracts
{
    #region Usings

    using System.Runtime.Serialization;

    using DataContracts;

    #endregion

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]

    // ReSharper disable once InconsistentNaming
    public class PwStatusGetCard : PwStatus
    {
        [DataMember]
        public PwCard Card;
    }
}
