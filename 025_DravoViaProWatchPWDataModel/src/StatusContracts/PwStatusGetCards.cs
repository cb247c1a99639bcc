/*
 * Extends PwStatus with a card count and a list of PwCard entries; base members are serialized
 * first, then CardCount before Cards.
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
    public class PwStatusGetCards : PwStatus
    {
        /// <summary>
        /// Order 0 against Cards' Order 1 fixes the sequence of these two members in the serialized
        /// output.
        /// </summary>
        [DataMember(Order = 0)]
        public int CardCount;

        [DataMember(Order = 1)]
        public List<PwCard> Cards;
    }
}
