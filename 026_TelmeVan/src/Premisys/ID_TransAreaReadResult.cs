/*
 * Maps a result row with a required BigInt Transaction_ID and four optional numeric columns: two
 * SmallInt flags and two Int counts. LINQ to SQL builds each row by writing straight into the
 * fields named by Storage, so the property setters run only when other code assigns them. Each
 * setter stores a new value only when it differs from the current one and has no other effect.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransAreaReadResult
    {
        private long _Transaction_ID;
        /// <summary>
        /// Nullable because the column lacks NOT NULL, so a SQL NULL arrives as null, not 0.
        /// Callers must check HasValue before reading .Value.
        /// </summary>
        private System.Nullable<short> _AreaStatusFlag;
        private System.Nullable<int> _OccupancyCount;
        private System.Nullable<int> _OccupancyCountSpecial;
        private System.Nullable<short> _PriorStatusFlag;

        public ID_TransAreaReadResult()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AreaStatusFlag", DbType = "SmallInt")]
        public System.Nullable<short> AreaStatusFlag
        {
            get
            {
                return this._AreaStatusFlag;
            }
            set
            {
                // Lifted != on Nullable<short>: null compared with null counts as equal and skips
                // the write. Null compared with 0 counts as different, so setting 0 over null does
                // store it.
                if ((this._AreaStatusFlag != value))
                {
                    this._AreaStatusFlag = value;
                }
            }
        }

        /// <summary>
        /// Int maps to int, with a range of -2,147,483,648 to 2,147,483,647. OccupancyCountSpecial
        /// below uses the same type and the same null rule.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_OccupancyCount", DbType = "Int")]
        public System.Nullable<int> OccupancyCount
        {
            get
            {
                return this._OccupancyCount;
            }
            set
            {
                if ((this._OccupancyCount != value))
                {
                    this._OccupancyCount = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_OccupancyCountSpecial", DbType = "Int")]
        public System.Nullable<int> OccupancyCountSpecial
        {
            get
            {
                return this._OccupancyCountSpecial;
            }
            set
            {
                if ((this._OccupancyCountSpecial != value))
                {
                    this._OccupancyCountSpecial = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_PriorStatusFlag", DbType = "SmallInt")]
        public System.Nullable<short> PriorStatusFlag
        {
            get
            {
                return this._PriorStatusFlag;
            }
            set
            {
                if ((this._PriorStatusFlag != value))
                {
                    this._PriorStatusFlag = value;
                }
            }
        }
    }
}
