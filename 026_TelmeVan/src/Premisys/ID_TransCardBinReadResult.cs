/*
 * Maps a result row with a required BigInt Transaction_ID, an optional SmallInt Bit_Count and an
 * optional 100-byte binary column, which LINQ to SQL fills through the Storage fields. The setters
 * assign only when the value changes.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransCardBinReadResult
    {
        private long _Transaction_ID;
        private System.Nullable<short> _Bit_Count;
        private global::System.Data.Linq.Binary _Bit_Array;

        public ID_TransCardBinReadResult()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Bit_Count", DbType = "SmallInt")]
        public System.Nullable<short> Bit_Count
        {
            get
            {
                return this._Bit_Count;
            }
            set
            {
                if ((this._Bit_Count != value))
                {
                    this._Bit_Count = value;
                }
            }
        }

        /// <summary>
        /// Binary(100) is fixed-length, so SQL Server pads shorter data with zero bytes. When not
        /// null the array is 100 bytes, room for 800 bits, whatever Bit_Count holds. The two
        /// columns are not checked against each other here.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Bit_Array", DbType = "Binary(100)")]
        public global::System.Data.Linq.Binary Bit_Array
        {
            get
            {
                return this._Bit_Array;
            }
            set
            {
                if ((this._Bit_Array != value))
                {
                    this._Bit_Array = value;
                }
            }
        }
    }
}
