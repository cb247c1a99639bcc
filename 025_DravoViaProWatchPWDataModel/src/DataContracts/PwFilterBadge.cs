using System;
using System.Runtime.Serialization;
//---------------
// PwFilterBadge
// Class used to filter Badge Data
//---------------
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwFilterBadge
    {
        // Field used to filter the data
        private pwFilterBadgeField m_FilterField;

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
        /// Same layout as PwFilterCard, except that FilterField is a pwFilterBadgeField.
        /// FilterField and FilterComparer are required and written first, so deserialization fails
        /// without them.
        /// </summary>
        [DataMember(IsRequired = true, Order = 0)]
        public pwFilterBadgeField FilterField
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
        /// Typed as PwCard.pwCardStatus. An untouched filter sends its zero value, because it has
        /// no comparer to mark it unused.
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
        /// All four parameters are always sent. Unset ones arrive as null, DateTime.MinValue, 0 or
        /// false, which look the same as real values. The choice of which one applies is not made
        /// here.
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
