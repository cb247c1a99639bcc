/*
 * Carries parameters for a card copy: the card number to copy, the new card number, issue and
 * expire dates, and a flag for disabling the copy card. Each property simply reads and writes its
 * private field, with no checks.
 */
using System;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwCopyCardParameters
    {
        /// <summary>
        /// The setters store any value unchanged, including null or an empty string.
        /// </summary>
        private string _copyCardNumber;
        [DataMember]
        public string CopyCardNumber
        {
            get
            {
                return _copyCardNumber;
            }
            set
            {
                _copyCardNumber = value;
            }
        }

        private string _newCardNumber;
        [DataMember]
        public string NewCardNumber
        {
            get
            {
                return _newCardNumber;
            }
            set
            {
                _newCardNumber = value;
            }
        }

        /// <summary>
        /// An IssueDate that is never set stays at DateTime.MinValue, and that value is still
        /// serialized.
        /// </summary>
        private DateTime _issueDate;
        [DataMember]
        public DateTime IssueDate
        {
            get
            {
                return _issueDate;
            }
            set
            {
                _issueDate = value;
            }
        }

        /// <summary>
        /// Nothing in this class compares ExpireDate with IssueDate.
        /// </summary>
        private DateTime _expireDate;
        [DataMember]
        public DateTime ExpireDate
        {
            get
            {
                return _expireDate;
            }
            set
            {
                _expireDate = value;
            }
        }

        /// <summary>
        /// Left unset, DisableCopyCard is false, and false is still sent.
        /// </summary>
        private bool _disableCopyCard;
        [DataMember]
        public bool DisableCopyCard
        {
            get
            {
                return _disableCopyCard;
            }
            set
            {
                _disableCopyCard = value;
            }
        }
    }
}
