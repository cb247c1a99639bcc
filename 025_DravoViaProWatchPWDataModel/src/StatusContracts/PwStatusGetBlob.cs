/*
 * Extends PwStatus with a raw byte array, which the data contract serializer writes as base64 text
 * in XML.
 */
namespace DravoVia.ProWatch.PWDataModel.StatusContracts
{
    #region Usings

    using System.Runtime.Serialization;

    #endregion

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
    public class PwStatusGetBlob : PwStatus
    {
        [DataMember]
        public byte[] BlobValue;
    }
}
