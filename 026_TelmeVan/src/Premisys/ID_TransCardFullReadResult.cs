/*
 * Maps a result row with a required BigInt Transaction_ID and five optional numeric columns of
 * SmallInt, Int and BigInt types. LINQ to SQL builds each row by writing directly into the fields
 * named by Storage, so the setters run only when other code assigns them, and even then they store
 * a value only if it differs. Every column except Transaction_ID is nullable, so any of them may
 * be null in a given row and callers should check before using .Value.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransCardFullReadResult
    {
        private long _Transaction_ID;
        private System.Nullable<short> _Format_Number;
        /// <summary>
        /// Facility_Code and Issue_Code are Int, Card_Number is BigInt, and Format_Number and
        /// Floor_Number are SmallInt. Values above 32,767 therefore fit only in the Int or BigInt
        /// properties.
        /// </summary>
        private System.Nullable<int> _Facility_Code;
        private System.Nullable<long> _Card_Number;
        private System.Nullable<int> _Issue_Code;
        private System.Nullable<short> _Floor_Number;

        public ID_TransCardFullReadResult()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Facility_Code", DbType = "Int")]
        public System.Nullable<int> Facility_Code
        {
            get
            {
                return this._Facility_Code;
            }
            set
            {
                if ((this._Facility_Code != value))
                {
                    this._Facility_Code = value;
                }
            }
        }

        /// <summary>
        /// Card_Number is a long, so a value such as 12,345,678,901, which exceeds Int, fits here.
        /// A SQL NULL comes through as null, not 0.
        /// </summary>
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Issue_Code", DbType = "Int")]
        public System.Nullable<int> Issue_Code
        {
            get
            {
                return this._Issue_Code;
            }
            set
            {
                if ((this._Issue_Code != value))
                {
                    this._Issue_Code = value;
                }
            }
        }

        /// <summary>
        /// Lifted != treats null and 0 as different, so assigning 0 to a null Floor_Number stores
        /// it. Assigning null over null skips the write.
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
