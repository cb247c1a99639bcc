/*
 * Holds one row of a query result as LINQ to SQL maps it. Each private field backs one public
 * property, and each property's ColumnAttribute names the database column type and, through
 * Storage, that field. Because Storage is given, LINQ to SQL fills the fields directly when it
 * reads rows, so the setters run only for assignments made in code. Every setter writes only when
 * the new value differs from the stored one. Nothing else runs in the setter: no change
 * notification and no validation.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.Linq.Expressions;
    
    
    public partial class ID_TransMaintReadResult
    {
        
        /// <summary>
        /// Non-nullable because the column is BigInt NOT NULL. Columns declared without NOT NULL
        /// use Nullable&lt;T&gt; or string instead, so a database NULL can be held.
        /// </summary>
        private long _Transaction_ID;
        
        /// <summary>
        /// Nullable to match the SmallInt column that allows NULL. A row with NULL here reads back
        /// as a Nullable with no value, not as 0.
        /// </summary>
        private System.Nullable<short> _SITE_ID;
        
        /// <summary>
        /// Strings hold NVarChar columns. A database NULL arrives as a null reference. The 255
        /// length in the attribute is not enforced by this class.
        /// </summary>
        private string _SITE_Name;
        
        private System.Nullable<short> _Channel_ID;
        
        private string _Channel_Name;
        
        /// <summary>
        /// SmallInt NOT NULL maps to plain short. On an instance built in code and never assigned,
        /// it reads 0.
        /// </summary>
        private short _SCP_ID;
        
        private string _SCP_Name;
        
        /// <summary>
        /// BigInt column that allows NULL, so a nullable long.
        /// </summary>
        private System.Nullable<long> _Serial_Number;
        
        /// <summary>
        /// Both time columns allow NULL, unlike Record_Time.
        /// </summary>
        private System.Nullable<System.DateTime> _Trans_Time;
        
        private System.Nullable<System.DateTime> _GMT_Time;
        
        /// <summary>
        /// Non-nullable DateTime for a NOT NULL column. If never assigned, it holds
        /// DateTime.MinValue rather than null.
        /// </summary>
        private System.DateTime _Record_Time;
        
        private short _SourceType_ID;
        
        private System.Nullable<short> _Source_ID;
        
        private System.Nullable<short> _Source_DB_ID;
        
        private string _Source_Name;
        
        private short _TransactionType_ID;
        
        private System.Nullable<short> _Tran_Code;
        
        /// <summary>
        /// The three description columns have their own lengths (150, 150 and 250). None of these
        /// limits is checked on assignment here.
        /// </summary>
        private string _SourceDescription;
        
        private string _TypeDescription;
        
        private string _TranCodeDescription;
        
        private short _NameSpace_ID;
        
        /// <summary>
        /// Both card-related numbers are nullable BigInt. A row without a card holder can carry
        /// nulls in these and in CardHolder_Name.
        /// </summary>
        private System.Nullable<long> _CardHolder_ID;
        
        private System.Nullable<long> _Card_Number;
        
        private string _CardHolder_Name;

        /// <summary>
        /// Takes no arguments and sets nothing. LINQ to SQL needs a parameterless constructor to
        /// build the object before filling its fields, and code can then set the properties one by
        /// one.
        /// </summary>
        public ID_TransMaintReadResult()
        {
        }

        /// <summary>
        /// Storage points LINQ to SQL at the backing field, so the setter below is bypassed when
        /// rows are read.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL")]
        public long Transaction_ID
        {
            get
            {
                return this._Transaction_ID;
            }
            set
            {
                // The guard only avoids rewriting an equal value. With a long, 5 != 5 is false, so
                // the field stays as is; 5 != 6 is true, so 6 is stored.
                if ((this._Transaction_ID != value))
                {
                    this._Transaction_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
        public System.Nullable<short> SITE_ID
        {
            get
            {
                return this._SITE_ID;
            }
            set
            {
                // For Nullable<short>, != is lifted. If both sides are null, it is false and
                // nothing is written. If one side is null and the other is 3, it is true and the
                // assignment runs. So null can be set over a value and back again.
                if ((this._SITE_ID != value))
                {
                    this._SITE_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_Name", DbType="NVarChar(255)")]
        public string SITE_Name
        {
            get
            {
                return this._SITE_Name;
            }
            set
            {
                // String != compares contents, not references. Assigning "Main" over an equal
                // "Main" does nothing, while null over "Main" stores null.
                if ((this._SITE_Name != value))
                {
                    this._SITE_Name = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_Name", DbType="NVarChar(255)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
        public short SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                // The non-nullable short compares by value. Setting 0 on a fresh instance is a
                // no-op, since the field already holds 0.
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_Name", DbType="NVarChar(255)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Serial_Number", DbType="BigInt")]
        public System.Nullable<long> Serial_Number
        {
            get
            {
                return this._Serial_Number;
            }
            set
            {
                // Works like the other nullable setters: null and a value always count as
                // different.
                if ((this._Serial_Number != value))
                {
                    this._Serial_Number = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Trans_Time", DbType="DateTime")]
        public System.Nullable<System.DateTime> Trans_Time
        {
            get
            {
                return this._Trans_Time;
            }
            set
            {
                // Nullable<DateTime> comparison matches on both having values and those values
                // being equal. Two DateTime values with the same ticks but different Kind compare
                // as equal, so Kind alone does not trigger a write.
                if ((this._Trans_Time != value))
                {
                    this._Trans_Time = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Time", DbType="DateTime")]
        public System.Nullable<System.DateTime> GMT_Time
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Record_Time", DbType="DateTime NOT NULL")]
        public System.DateTime Record_Time
        {
            get
            {
                return this._Record_Time;
            }
            set
            {
                // Record_Time can never be null here, so clearing it is not possible. Assigning
                // default(DateTime) stores DateTime.MinValue.
                if ((this._Record_Time != value))
                {
                    this._Record_Time = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL")]
        public short SourceType_ID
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_ID", DbType="SmallInt")]
        public System.Nullable<short> Source_ID
        {
            get
            {
                return this._Source_ID;
            }
            set
            {
                // Source_ID and Source_DB_ID are separate nullable columns. Setting one does not
                // touch the other.
                if ((this._Source_ID != value))
                {
                    this._Source_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_DB_ID", DbType="SmallInt")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_Name", DbType="NVarChar(255)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL")]
        public short TransactionType_ID
        {
            get
            {
                return this._TransactionType_ID;
            }
            set
            {
                // Non-nullable like SourceType_ID, while Tran_Code next to it allows NULL.
                if ((this._TransactionType_ID != value))
                {
                    this._TransactionType_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDescription", DbType="NVarChar(150)")]
        public string SourceDescription
        {
            get
            {
                return this._SourceDescription;
            }
            set
            {
                // The assignment is kept even when the new string is longer than the column's 150
                // characters. The class does no truncation.
                if ((this._SourceDescription != value))
                {
                    this._SourceDescription = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeDescription", DbType="NVarChar(150)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TranCodeDescription", DbType="NVarChar(250)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
        public short NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                // Plain short comparison. The NOT NULL column means a read row always supplies a
                // value here.
                if ((this._NameSpace_ID != value))
                {
                    this._NameSpace_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt")]
        public System.Nullable<long> Card_Number
        {
            get
            {
                return this._Card_Number;
            }
            set
            {
                // Card_Number and CardHolder_ID are independent nullable longs. A row can have a
                // card number with no holder ID, or the reverse, without either setter objecting.
                if ((this._Card_Number != value))
                {
                    this._Card_Number = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_Name", DbType="NVarChar(255)")]
        public string CardHolder_Name
        {
            get
            {
                return this._CardHolder_Name;
            }
            set
            {
                // The last setter follows the same rule as the others. An equal string or two
                // nulls leave the field alone, and anything else, including an empty string over
                // null, replaces it.
                if ((this._CardHolder_Name != value))
                {
                    this._CardHolder_Name = value;
                }
            }
        }
    }
}
