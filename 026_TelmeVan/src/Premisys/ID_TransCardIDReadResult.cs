/*
 * Maps a result row with a required BigInt Transaction_ID and three optional columns: SmallInt
 * Format_Number and Floor_Number, and BigInt Card_Number. LINQ to SQL fills the Storage fields
 * directly when reading rows, so the setters run only for other callers. Each setter assigns only
 * when the value changes, and a column without NOT NULL arrives as null rather than a default
 * number.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransCardIDReadResult
    {
        private long _Transaction_ID;
        private System.Nullable<short> _Format_Number;
        /// <summary>
        /// Nullable BigInt: null stands for a SQL NULL and is distinct from 0, and the lifted != in
        /// the setter also treats the two as different values.
        /// </summary>
        private System.Nullable<long> _Card_Number;
        private System.Nullable<short> _Floor_Number;

        public ID_TransCardIDReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Transaction_ID", DbType = "BigInt NOT NULL")]
        public long Transaction_ID
        {
            get
            {
                return this._Transaction_ID;
            }
            set
            {
                if ((this._Transaction_ID != value))
                {
                    this._Transaction_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Format_Number", DbType = "SmallInt")]
        public System.Nullable<short> Format_Number
        {
            get
            {
                return this._Format_Number;
            }
            set
            {
                if ((this._Format_Number != value))
                {
                    this._Format_Number = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Card_Number", DbType = "BigInt")]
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
        /// SmallInt limits Floor_Number to -32,768 through 32,767. A larger number does not fit
        /// this property's type.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Floor_Number", DbType = "SmallInt")]
        public System.Nullable<short> Floor_Number
        {
            get
            {
                return this._Floor_Number;
            }
            set
            {
                if ((this._Floor_Number != value))
                {
                    this._Floor_Number = value;
                }
            }
        }
    }
}
