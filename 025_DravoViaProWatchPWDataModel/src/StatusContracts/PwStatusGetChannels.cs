/*
 * Returns a list of PwChannel entries as a data contract that extends PwStatus, so the inherited
 * status members are serialized alongside it.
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
    public class PwStatusGetChannels : PwStatus
    {
        /// <summary>
        /// Order only ranks members within this type, and Channels is the only member here.
        /// </summary>
        [DataMember(Order = 0)]
        public List<PwChannel> Channels;
    }
}
