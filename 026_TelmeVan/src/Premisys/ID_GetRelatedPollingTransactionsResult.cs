/*
 * Holds one LINQ to SQL result row describing a single transaction together with the site,
 * channel, controller and card holder linked to it. The transaction's own columns are required: a
 * namespace and node ID pair, source type, transaction type, code, a 64-bit ID and a timestamp.
 * All of the related site, channel, SCP, serial number and card holder columns are nullable, so
 * they can be empty when nothing is linked in the row. LINQ to SQL fills the private fields
 * through each Column attribute's Storage, and the properties only store and return them.
 */
namespace TelmeVan.Premisys {
    
    
    public class ID_GetRelatedPollingTransactionsResult {
        
        /// <summary>
        /// Namespace_ID, Node_ID, SourceType_ID, TransactionType_ID and Tran_Code are SmallInt NOT
        /// NULL, so each is a plain short in the range -32768 to 32767 and starts at 0 on an object
        /// built by hand.
        /// </summary>
        private short _Namespace_ID;
        
        private short _Node_ID;
        
        private short _SourceType_ID;
        
        private short _TransactionType_ID;
        
        private short _Tran_Code;
        
        /// <summary>
        /// Transaction_ID maps to BigInt NOT NULL and is a non-nullable long, able to hold values
        /// up to 9,223,372,036,854,775,807.
        /// </summary>
        private long _Transaction_ID;
        
        /// <summary>
        /// TransactionTime is a non-nullable DateTime and holds default(DateTime) until it is set.
        /// The SQL DateTime column stores time in steps of about 3.33 ms, so the value read back is
        /// rounded to that step rather than holding full 100-nanosecond ticks.
        /// </summary>
        private System.DateTime _TransactionTime;
        
        /// <summary>
        /// SITE_ID, Channel_ID and SCP_ID are nullable, unlike the required transaction keys above.
        /// A row whose location columns are NULL keeps all three as null.
        /// </summary>
        private System.Nullable<short> _SITE_ID;
        
        private System.Nullable<short> _Channel_ID;
        
        private System.Nullable<short> _SCP_ID;
        
        /// <summary>
        /// SITE_Name, SCP_Name and Channel_Name come from NVarChar(255) columns and may be null
        /// whether or not the matching ID is set; nothing here keeps each name consistent with its
        /// ID.
        /// </summary>
        private string _SITE_Name;
        
        /// <summary>
        /// Serial_Number comes from a BigInt column as long?, so a missing serial number is null
        /// rather than 0.
        /// </summary>
        private System.Nullable<long> _Serial_Number;
        
        private string _SCP_Name;
        
        private string _Channel_Name;
        
        /// <summary>
        /// CardHolder_ID and Card_Number are nullable longs and CardHolder_Name is a string. Each
        /// can be null on its own, and nothing here requires the three to be set together.
        /// </summary>
        private System.Nullable<long> _CardHolder_ID;
        
        private System.Nullable<long> _Card_Number;
        
        private string _CardHolder_Name;

        /// <summary>
        /// LINQ to SQL creates each row through this parameterless constructor before it writes the
        /// fields.
        /// </summary>
        public ID_GetRelatedPollingTransactionsResult() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Namespace_ID", DbType="SmallInt NOT NULL")]
        public short Namespace_ID {
            get {
                return this._Namespace_ID;
            }
            set {
                if ((this._Namespace_ID != value)) {
                    this._Namespace_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
        public short Node_ID {
            get {
                return this._Node_ID;
            }
            set {
                if ((this._Node_ID != value)) {
                    this._Node_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL")]
        public short SourceType_ID {
            get {
                return this._SourceType_ID;
            }
            set {
                if ((this._SourceType_ID != value)) {
                    this._SourceType_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL")]
        public short TransactionType_ID {
            get {
                return this._TransactionType_ID;
            }
            set {
                if ((this._TransactionType_ID != value)) {
                    this._TransactionType_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt NOT NULL")]
        public short Tran_Code {
            get {
                return this._Tran_Code;
            }
            set {
                if ((this._Tran_Code != value)) {
                    this._Tran_Code = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL")]
        public long Transaction_ID {
            get {
                return this._Transaction_ID;
            }
            set {
                if ((this._Transaction_ID != value)) {
                    this._Transaction_ID = value;
                }
            }
        }

        /// <summary>
        /// Storage makes LINQ to SQL write _TransactionTime directly, so loading a row does not
        /// call the setter.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionTime", DbType="DateTime NOT NULL")]
        public System.DateTime TransactionTime {
            get {
                return this._TransactionTime;
            }
            set {
                // DateTime equality compares ticks and ignores Kind. A Utc value with the same
                // ticks as the stored Local value therefore counts as equal, and the field keeps
                // its old Kind.
                if ((this._TransactionTime != value)) {
                    this._TransactionTime = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
        public System.Nullable<short> SITE_ID {
            get {
                return this._SITE_ID;
            }
            set {
                if ((this._SITE_ID != value)) {
                    this._SITE_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt")]
        public System.Nullable<short> Channel_ID {
            get {
                return this._Channel_ID;
            }
            set {
                if ((this._Channel_ID != value)) {
                    this._Channel_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID {
            get {
                return this._SCP_ID;
            }
            set {
                if ((this._SCP_ID != value)) {
                    this._SCP_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_Name", DbType="NVarChar(255)")]
        public string SITE_Name {
            get {
                return this._SITE_Name;
            }
            set {
                if ((this._SITE_Name != value)) {
                    this._SITE_Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Serial_Number", DbType="BigInt")]
        public System.Nullable<long> Serial_Number {
            get {
                return this._Serial_Number;
            }
            set {
                // Lifted != on long? treats null and 0 as different, so replacing a null serial
                // number with 0 stores the 0.
                if ((this._Serial_Number != value)) {
                    this._Serial_Number = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_Name", DbType="NVarChar(255)")]
        public string SCP_Name {
            get {
                return this._SCP_Name;
            }
            set {
                if ((this._SCP_Name != value)) {
                    this._SCP_Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_Name", DbType="NVarChar(255)")]
        public string Channel_Name {
            get {
                return this._Channel_Name;
            }
            set {
                if ((this._Channel_Name != value)) {
                    this._Channel_Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt")]
        public System.Nullable<long> CardHolder_ID {
            get {
                return this._CardHolder_ID;
            }
            set {
                if ((this._CardHolder_ID != value)) {
                    this._CardHolder_ID = value;
                }
            }
        }

        /// <summary>
        /// Card_Number is held as a 64-bit integer, so any formatting or leading zeros must be
        /// handled by the caller.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt")]
        public System.Nullable<long> Card_Number {
            get {
                return this._Card_Number;
            }
            set {
                if ((this._Card_Number != value)) {
                    this._Card_Number = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_Name", DbType="NVarChar(255)")]
        public string CardHolder_Name {
            get {
                return this._CardHolder_Name;
            }
            set {
                if ((this._CardHolder_Name != value)) {
                    this._CardHolder_Name = value;
                }
            }
        }
    }
}
