/*
 * Maps a result row with a required BigInt Transaction_ID, an optional SmallInt Digit_Count and an
 * optional 400-byte binary column. LINQ to SQL fills the Storage fields directly, and the setters
 * assign only when the new value differs.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransCardBcdReadResult
    {
        private long _Transaction_ID;
        private System.Nullable<short> _Digit_Count;
        private global::System.Data.Linq.Binary _Bcd_Array;

        public ID_TransCardBcdReadResult()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Digit_Count", DbType = "SmallInt")]
        public System.Nullable<short> Digit_Count
        {
            get
            {
                return this._Digit_Count;
            }
            set
            {
                if ((this._Digit_Count != value))
                {
                    this._Digit_Count = value;
                }
            }
        }

        /// <summary>
        /// Binary(400) is fixed-length, so SQL Server pads shorter data with zero bytes up to 400.
        /// When not null, Bcd_Array.Length is 400 whatever Digit_Count holds. The != in the setter
        /// uses Binary's content comparison, not reference identity.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Bcd_Array", DbType = "Binary(400)")]
        public global::System.Data.Linq.Binary Bcd_Array
        {
            get
            {
                return this._Bcd_Array;
            }
            set
            {
                if ((this._Bcd_Array != value))
                {
                    this._Bcd_Array = value;
                }
            }
        }
    }
}
