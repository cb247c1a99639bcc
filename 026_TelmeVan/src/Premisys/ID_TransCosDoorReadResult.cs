/*
 * Maps a result row with a required BigInt Transaction_ID and four optional SmallInt columns that
 * pair a current value with a prior one, Door_Status with Door_Prior and AP_Status with AP_Prior.
 * LINQ to SQL writes the Storage fields directly when reading rows, and the setters store a value
 * only if it differs from the current one. Every column except Transaction_ID is nullable, so
 * either member of a pair may be null.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransCosDoorReadResult
    {
        private long _Transaction_ID;
        /// <summary>
        /// Door_Status and Door_Prior are declared apart, with the AP pair between them. Field
        /// order does not affect mapping, because each ColumnAttribute without a Name binds by its
        /// member name.
        /// </summary>
        private System.Nullable<short> _Door_Status;
        private System.Nullable<short> _AP_Status;
        private System.Nullable<short> _AP_Prior;
        private System.Nullable<short> _Door_Prior;

        public ID_TransCosDoorReadResult()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Door_Status", DbType = "SmallInt")]
        public System.Nullable<short> Door_Status
        {
            get
            {
                return this._Door_Status;
            }
            set
            {
                // Lifted comparison: null compared with null is equal and skipped, while null
                // compared with any number is a change and is stored.
                if ((this._Door_Status != value))
                {
                    this._Door_Status = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AP_Status", DbType = "SmallInt")]
        public System.Nullable<short> AP_Status
        {
            get
            {
                return this._AP_Status;
            }
            set
            {
                if ((this._AP_Status != value))
                {
                    this._AP_Status = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AP_Prior", DbType = "SmallInt")]
        public System.Nullable<short> AP_Prior
        {
            get
            {
                return this._AP_Prior;
            }
            set
            {
                if ((this._AP_Prior != value))
                {
                    this._AP_Prior = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Door_Prior", DbType = "SmallInt")]
        public System.Nullable<short> Door_Prior
        {
            get
            {
                return this._Door_Prior;
            }
            set
            {
                if ((this._Door_Prior != value))
                {
                    this._Door_Prior = value;
                }
            }
        }
    }
}
