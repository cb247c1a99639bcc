using System;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    /// <summary>
    /// Card Data Contract
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwCard
    {
        [DataMember]
        public string CardNumber { get; set; }

        [DataMember]
        public pwCardStatus CardStatus { get; set; }

        [DataMember]
        public DateTime IssueDate { get; set; }

        [DataMember]
        public DateTime ExpireDate { get; set; }

        [DataMember]
        public PwCompany Company { get; set; }

        /// <summary>
        /// Card status, from the ProWatch status codes A, D, X, O, L, S, T, U and V; any other code is pwUnknown.
        /// </summary>
        [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
        public enum pwCardStatus
        {
            [EnumMember]
            pwValid = 0,
            [EnumMember]
            pwInvalid = 1,
            [EnumMember]
            pwExpired = 2,
            [EnumMember]
            pwOneTime = 3,
            [EnumMember]
            pwLost = 4,
            [EnumMember]
            pwStolen = 5,
            [EnumMember]
            pwNotTracked = 6,
            [EnumMember]
            pwUnclassified = 7,
            [EnumMember]
            pwVoid = 8,
            [EnumMember]
            pwUnknown = 9
        }
    }
}
