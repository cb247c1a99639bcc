/*
 * Extends PwStatus with a single PwBlob, so one blob travels in the same response as the inherited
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
    public class PwStatusGetBlobField : PwStatus
    {
        [DataMember]
        public PwBlob Blob;
    }
}
