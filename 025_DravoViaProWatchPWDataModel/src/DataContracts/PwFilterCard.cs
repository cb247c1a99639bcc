using System;
using System.Runtime.Serialization;
//---------------
// PwFilterCard
// Class used to filter Card Data
//---------------
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwFilterCard
    {
        // Field used to filter the data
        private pwFilterCardField m_FilterField;

        // Comparison operator
        private pwFilterComparer m_FilterComparer;

        // BadgeField
        private string m_szBadgeField;

        // Card Status field (does not have a comparison operator so we do not have the
        // two field solution like we used for string, date, int, bool fields.
        private PwCard.pwCardStatus m_FilterCardStatus;

        // String comparison parameter, used to compare against
        // strings
        private string m_szFilterString;

        // Date comparison parameter, used to compare against
        // dates
        private DateTime m_szFilterDate;

        // Integer comparison parameter, used to compare against
        // integers
        private int m_szFilterInt;

        // Boolean parameter, used to test for true or false
        private bool m_szFilterBoolean;


        #region "Data Contract Data Members"

        /// <summary>
        /// Deserialization fails if FilterField or FilterComparer is missing. Order puts these two
        /// first, and the rest follow alphabetically.
        /// </summary>
        [DataMember(IsRequired = true, Order = 0)]
        public pwFilterCardField FilterField
        {
            get
            {
                return m_FilterField;
            }
            set
            {
                m_FilterField = value;
            }
        }

        [DataMember(IsRequired = true, Order = 1)]
        public pwFilterComparer FilterComparer
        {
            get
            {
                return m_FilterComparer;
            }
            set
            {
                m_FilterComparer = value;
            }
        }

        /// <summary>
        /// The wire name is CustomBadgeField even though the field is m_szBadgeField.
        /// </summary>
        [DataMember()]
        public string CustomBadgeField
        {
            get { return m_szBadgeField; }
            set { m_szBadgeField = value; }
        }

        /// <summary>
        /// This has no comparer of its own. An untouched filter sends the zero value of
        /// pwCardStatus.
        /// </summary>
        [DataMember()]
        public PwCard.pwCardStatus FilterCardStatus
        {
            get
            {
                return m_FilterCardStatus;
            }
            set
            {
                m_FilterCardStatus = value;
            }
        }

        /// <summary>
        /// The string, date, int and bool parameters are all sent every time. Unset ones carry
        /// null, DateTime.MinValue, 0 or false, so the receiver cannot tell "not set" from a real
        /// zero or false. This class does not choose which parameter counts.
        /// </summary>
        [DataMember()]
        public string FilterString
        {
            get
            {
                return m_szFilterString;
            }
            set
            {
                m_szFilterString = value;
            }
        }

        [DataMember()]
        public DateTime FilterDate
        {
            get
            {
                return m_szFilterDate;
            }
            set
            {
                m_szFilterDate = value;
            }
        }

        [DataMember()]
        public int FilterInt
        {
            get
            {
                return m_szFilterInt;
            }
            set
            {
                m_szFilterInt = value;
            }
        }

        [DataMember()]
        public bool FilterBoolean
        {
            get
            {
                return m_szFilterBoolean;
            }
            set
            {
                m_szFilterBoolean = value;
            }
        }
        #endregion
    }
}
