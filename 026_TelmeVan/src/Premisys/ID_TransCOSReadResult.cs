/*
 * Maps a result row with three required columns, a BigInt Transaction_ID and two SmallInt values,
 * Status and Old_Status, which LINQ to SQL fills through their Storage fields. All three are NOT
 * NULL, so the properties use plain value types and never hold null. The setters assign only when
 * the value changes.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransCOSReadResult
    {
        private long _Transaction_ID;
        private short _Status;
        private short _Old_Status;

        public ID_TransCOSReadResult()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Status", DbType = "SmallInt NOT NULL")]
        public short Status
        {
            get
            {
                return this._Status;
            }
            set
            {
                if ((this._Status != value))
                {
                    this._Status = value;
                }
            }
        }

        /// <summary>
        /// Old_Status sits beside Status in the same row, so a caller can compare the two. This
        /// class does no comparison itself.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Old_Status", DbType = "SmallInt NOT NULL")]
        public short Old_Status
        {
            get
            {
                return this._Old_Status;
            }
            set
            {
                if ((this._Old_Status != value))
                {
                    this._Old_Status = value;
                }
            }
        }
    }
}
