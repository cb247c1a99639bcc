/*
 * Holds one row of a transaction read result, mapped through LINQ to SQL column attributes. Each
 * public property has a Column attribute whose Storage names the private field beside it, so LINQ
 * to SQL fills those fields directly when it builds a row, and the setters run only when other
 * code assigns a value. Every column is a nullable number, a nullable DateTime or a string, so any
 * column can read as null. The class keeps no shared state, does no validation and raises no
 * change notifications: each setter compares and stores.
 */
using System;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// LINQ to SQL needs a public parameterless constructor and settable members to build one
    /// instance per row; the class supplies both and adds no behaviour of its own.
    /// </summary>
    public class ID_TransReadResult
    {
        /// <summary>
        /// These backing fields are named exactly as in the Storage arguments below, and LINQ to
        /// SQL finds them by that string, so renaming a field without its attribute breaks the
        /// mapping. SmallInt columns map to short and BigInt columns map to long, so the short
        /// fields hold only -32768 to 32767.
        /// </summary>
        private System.Nullable<long> _Transaction_ID;
        private System.Nullable<short> _SITE_ID;
        private string _SITE_Name;
        private System.Nullable<short> _Channel_ID;
        private string _Channel_Name;
        private System.Nullable<short> _SCP_ID;
        private string _SCP_Name;
        private System.Nullable<long> _Serial_Number;
        /// <summary>
        /// The three DateTime fields are kept apart, and the class never derives one from another
        /// or converts between them.
        /// </summary>
        private System.Nullable<DateTime> _Trans_Time;
        private System.Nullable<DateTime> _GMT_Time;
        private System.Nullable<DateTime> _Record_Time;
        private System.Nullable<short> _SourceType_ID;
        private System.Nullable<short> _Source_ID;
        private System.Nullable<short> _Source_DB_ID;
        private string _Source_Name;
        private System.Nullable<short> _TransactionType_ID;
        private System.Nullable<short> _Tran_Code;
        private string _SourceDescription;
        private string _TypeDescription;
        private string _TranCodeDescription;
        private string _UserDescription;
        private System.Nullable<short> _NameSpace_ID;
        /// <summary>
        /// CardHolder_ID and Card_Number are 64-bit, so values up to 9,223,372,036,854,775,807 fit
        /// without loss.
        /// </summary>
        private System.Nullable<long> _CardHolder_ID;
        private System.Nullable<long> _Card_Number;
        private string _CardHolder_Name;
        private System.Nullable<short> _ElevatorFloor;

        /// <summary>
        /// Every field starts as null, the same value a NULL column gives, so a property that is
        /// never assigned reads as null.
        /// </summary>
        public ID_TransReadResult()
        {
        }

        /// <summary>
        /// Storage points LINQ to SQL at _Transaction_ID, so reading a row writes the field
        /// directly and skips the setter. DbType describes the column type and is not checked by
        /// this class.
        /// </summary>
        [Column(Storage = "_Transaction_ID", DbType = "BigInt")]
        public System.Nullable<long> Transaction_ID
        {
            get
            {
                return this._Transaction_ID;
            }
            set
            {
                // This uses lifted nullable comparison. If the field holds null, assigning null
                // compares as equal and nothing is stored. Assigning 5 is unequal and stores 5,
                // and assigning 5 again compares as equal and leaves the field as it is. The store
                // is the setter's only action.
                if ((this._Transaction_ID != value))
                {
                    this._Transaction_ID = value;
                }
            }
        }

        [Column(Storage = "_SITE_ID", DbType = "SmallInt")]
        public System.Nullable<short> SITE_ID
        {
            get
            {
                return this._SITE_ID;
            }
            set
            {
                if ((this._SITE_ID != value))
                {
                    this._SITE_ID = value;
                }
            }
        }

        /// <summary>
        /// NVarChar(255) states the column width, but this property takes a string of any length,
        /// so a 300-character value is kept whole here.
        /// </summary>
        [Column(Storage = "_SITE_Name", DbType = "NVarChar(255)")]
        public string SITE_Name
        {
            get
            {
                return this._SITE_Name;
            }
            set
            {
                // String != compares contents ordinally. "A" and "a" count as different and
                // trigger the store, while two separate instances holding the same text count as
                // equal and store nothing.
                if ((this._SITE_Name != value))
                {
                    this._SITE_Name = value;
                }
            }
        }

        [Column(Storage = "_Channel_ID", DbType = "SmallInt")]
        public System.Nullable<short> Channel_ID
        {
            get
            {
                return this._Channel_ID;
            }
            set
            {
                if ((this._Channel_ID != value))
                {
                    this._Channel_ID = value;
                }
            }
        }

        [Column(Storage = "_Channel_Name", DbType = "NVarChar(255)")]
        public string Channel_Name
        {
            get
            {
                return this._Channel_Name;
            }
            set
            {
                if ((this._Channel_Name != value))
                {
                    this._Channel_Name = value;
                }
            }
        }

        [Column(Storage = "_SCP_ID", DbType = "SmallInt")]
        public System.Nullable<short> SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        [Column(Storage = "_SCP_Name", DbType = "NVarChar(255)")]
        public string SCP_Name
        {
            get
            {
                return this._SCP_Name;
            }
            set
            {
                if ((this._SCP_Name != value))
                {
                    this._SCP_Name = value;
                }
            }
        }

        [Column(Storage = "_Serial_Number", DbType = "BigInt")]
        public System.Nullable<long> Serial_Number
        {
            get
            {
                return this._Serial_Number;
            }
            set
            {
                if ((this._Serial_Number != value))
                {
                    this._Serial_Number = value;
                }
            }
        }

        /// <summary>
        /// DateTime? accepts values from DateTime.MinValue upward, while the SQL DateTime type
        /// starts in 1753. This setter does no range check, so an earlier value is held as given.
        /// </summary>
        [Column(Storage = "_Trans_Time", DbType = "DateTime")]
        public System.Nullable<DateTime> Trans_Time
        {
            get
            {
                return this._Trans_Time;
            }
            set
            {
                if ((this._Trans_Time != value))
                {
                    this._Trans_Time = value;
                }
            }
        }

        [Column(Storage = "_GMT_Time", DbType = "DateTime")]
        public System.Nullable<DateTime> GMT_Time
        {
            get
            {
                return this._GMT_Time;
            }
            set
            {
                if ((this._GMT_Time != value))
                {
                    this._GMT_Time = value;
                }
            }
        }

        /// <summary>
        /// Assigning null here clears an earlier time, because null != a set value is true and the
        /// store runs.
        /// </summary>
        [Column(Storage = "_Record_Time", DbType = "DateTime")]
        public System.Nullable<DateTime> Record_Time
        {
            get
            {
                return this._Record_Time;
            }
            set
            {
                if ((this._Record_Time != value))
                {
                    this._Record_Time = value;
                }
            }
        }

        [Column(Storage = "_SourceType_ID", DbType = "SmallInt")]
        public System.Nullable<short> SourceType_ID
        {
            get
            {
                return this._SourceType_ID;
            }
            set
            {
                if ((this._SourceType_ID != value))
                {
                    this._SourceType_ID = value;
                }
            }
        }

        [Column(Storage = "_Source_ID", DbType = "SmallInt")]
        public System.Nullable<short> Source_ID
        {
            get
            {
                return this._Source_ID;
            }
            set
            {
                if ((this._Source_ID != value))
                {
                    this._Source_ID = value;
                }
            }
        }

        [Column(Storage = "_Source_DB_ID", DbType = "SmallInt")]
        public System.Nullable<short> Source_DB_ID
        {
            get
            {
                return this._Source_DB_ID;
            }
            set
            {
                if ((this._Source_DB_ID != value))
                {
                    this._Source_DB_ID = value;
                }
            }
        }

        /// <summary>
        /// Source_Name is stored separately from Source_ID and Source_DB_ID. Nothing in this class
        /// keeps the name in step with either ID.
        /// </summary>
        [Column(Storage = "_Source_Name", DbType = "NVarChar(255)")]
        public string Source_Name
        {
            get
            {
                return this._Source_Name;
            }
            set
            {
                if ((this._Source_Name != value))
                {
                    this._Source_Name = value;
                }
            }
        }

        [Column(Storage = "_TransactionType_ID", DbType = "SmallInt")]
        public System.Nullable<short> TransactionType_ID
        {
            get
            {
                return this._TransactionType_ID;
            }
            set
            {
                if ((this._TransactionType_ID != value))
                {
                    this._TransactionType_ID = value;
                }
            }
        }

        /// <summary>
        /// Tran_Code is a SmallInt column separate from TransactionType_ID. The class links the two
        /// nowhere, so any pair of values can exist together.
        /// </summary>
        [Column(Storage = "_Tran_Code", DbType = "SmallInt")]
        public System.Nullable<short> Tran_Code
        {
            get
            {
                return this._Tran_Code;
            }
            set
            {
                if ((this._Tran_Code != value))
                {
                    this._Tran_Code = value;
                }
            }
        }

        /// <summary>
        /// The four description columns from here on differ only in declared width, 150 or 250, and
        /// the property code enforces neither width.
        /// </summary>
        [Column(Storage = "_SourceDescription", DbType = "NVarChar(150)")]
        public string SourceDescription
        {
            get
            {
                return this._SourceDescription;
            }
            set
            {
                if ((this._SourceDescription != value))
                {
                    this._SourceDescription = value;
                }
            }
        }

        [Column(Storage = "_TypeDescription", DbType = "NVarChar(150)")]
        public string TypeDescription
        {
            get
            {
                return this._TypeDescription;
            }
            set
            {
                if ((this._TypeDescription != value))
                {
                    this._TypeDescription = value;
                }
            }
        }

        [Column(Storage = "_TranCodeDescription", DbType = "NVarChar(250)")]
        public string TranCodeDescription
        {
            get
            {
                return this._TranCodeDescription;
            }
            set
            {
                if ((this._TranCodeDescription != value))
                {
                    this._TranCodeDescription = value;
                }
            }
        }

        [Column(Storage = "_UserDescription", DbType = "NVarChar(250)")]
        public string UserDescription
        {
            get
            {
                return this._UserDescription;
            }
            set
            {
                if ((this._UserDescription != value))
                {
                    this._UserDescription = value;
                }
            }
        }

        [Column(Storage = "_NameSpace_ID", DbType = "SmallInt")]
        public System.Nullable<short> NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                if ((this._NameSpace_ID != value))
                {
                    this._NameSpace_ID = value;
                }
            }
        }

        [Column(Storage = "_CardHolder_ID", DbType = "BigInt")]
        public System.Nullable<long> CardHolder_ID
        {
            get
            {
                return this._CardHolder_ID;
            }
            set
            {
                if ((this._CardHolder_ID != value))
                {
                    this._CardHolder_ID = value;
                }
            }
        }

        /// <summary>
        /// Card_Number is held as a long, so leading digits of zero do not survive: 00123 is stored
        /// and read back as 123.
        /// </summary>
        [Column(Storage = "_Card_Number", DbType = "BigInt")]
        public System.Nullable<long> Card_Number
        {
            get
            {
                return this._Card_Number;
            }
            set
            {
                if ((this._Card_Number != value))
                {
                    this._Card_Number = value;
                }
            }
        }

        /// <summary>
        /// CardHolder_Name can be null even when CardHolder_ID has a value, because each column is
        /// filled on its own.
        /// </summary>
        [Column(Storage = "_CardHolder_Name", DbType = "NVarChar(255)")]
        public string CardHolder_Name
        {
            get
            {
                return this._CardHolder_Name;
            }
            set
            {
                if ((this._CardHolder_Name != value))
                {
                    this._CardHolder_Name = value;
                }
            }
        }

        /// <summary>
        /// ElevatorFloor is a nullable short, so a row with no floor reads as null rather than 0.
        /// Reading .Value on it while HasValue is false throws InvalidOperationException.
        /// </summary>
        [Column(Storage = "_ElevatorFloor", DbType = "SmallInt")]
        public System.Nullable<short> ElevatorFloor
        {
            get
            {
                return this._ElevatorFloor;
            }
            set
            {
                // As an example, with the field at null, assigning 3 stores 3 because null != 3 is
                // true. Assigning 3 again compares equal and leaves the field untouched.
                if ((this._ElevatorFloor != value))
                {
                    this._ElevatorFloor = value;
                }
            }
        }
    }
}
