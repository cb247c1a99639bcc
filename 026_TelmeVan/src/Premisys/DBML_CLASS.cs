/*
 * Holds two row shapes that LINQ to SQL fills from query results: one row per time-zone interval
 * and one per holiday, each carrying site, channel and SCP keys and a computer name. Each column
 * attribute names a private backing field as Storage, so the mapper writes that field directly,
 * and the public setters run only when application code assigns a value. Columns declared NOT NULL
 * map to plain value types, while nullable columns map to Nullable<T> or string, so a database
 * NULL arrives as null rather than as zero or false. The two classes share no state and do nothing
 * beyond storing values.
 */
namespace TelmeVan.Premisys
{
    /// <summary>
    /// One result row for a time-zone interval, combining the key columns with the mode, day mask,
    /// start and end times and an enable flag.
    /// </summary>
    public class ID_Command_1103Result
    {

        /// <summary>
        /// SmallInt NOT NULL, so the value always fits a short (-32768 to 32767) and is never null
        /// once the mapper fills the row.
        /// </summary>
        private short _SITE_ID;

        private short _Channel_ID;

        private short _SCP_ID;

        private short _TimeZone_ID;

        /// <summary>
        /// Nullable because the column is a plain Int: a row with NULL here reads back as null, and
        /// code must check HasValue before using it.
        /// </summary>
        private System.Nullable<int> _Mercury_TimeZone_Index;

        private short _TimeZoneMode_ID;

        private string _ComputerName;

        private short _Interval_ID;

        /// <summary>
        /// Declared as short to match SmallInt; in the holiday row the column of the same name is a
        /// nullable int, so code moving a value from there to here needs a null check and a
        /// narrowing cast.
        /// </summary>
        private short _DayMask;

        /// <summary>
        /// Start and end are nullable ints, and nothing in this class checks that StartTime is not
        /// after EndTime or that either is set.
        /// </summary>
        private System.Nullable<int> _StartTime;

        private System.Nullable<int> _EndTime;

        /// <summary>
        /// Backed by a Bit NOT NULL column, so the flag is always true or false, never null.
        /// </summary>
        private bool _Enable;

        /// <summary>
        /// A public parameterless constructor lets the LINQ to SQL materializer create an empty row
        /// before it fills the fields named in the Storage settings.
        /// </summary>
        public ID_Command_1103Result()
        {
        }

        /// <summary>
        /// Storage points the mapper at _SITE_ID, so loading a row bypasses this setter; renaming
        /// the field without updating the attribute breaks the mapping.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SITE_ID", DbType = "SmallInt NOT NULL")]
        public short SITE_ID
        {
            get
            {
                return this._SITE_ID;
            }
            set
            {
                // The comparison only skips assigning an equal value; with no change notification
                // in this class, the stored result is the same as a plain assignment.
                if ((this._SITE_ID != value))
                {
                    this._SITE_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Channel_ID", DbType = "SmallInt NOT NULL")]
        public short Channel_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt NOT NULL")]
        public short SCP_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TimeZone_ID", DbType = "SmallInt NOT NULL")]
        public short TimeZone_ID
        {
            get
            {
                return this._TimeZone_ID;
            }
            set
            {
                if ((this._TimeZone_ID != value))
                {
                    this._TimeZone_ID = value;
                }
            }
        }

        /// <summary>
        /// The DbType text tells the mapper the column is a nullable Int; it has to agree with the
        /// Nullable&lt;int&gt; property type, or reading a NULL fails.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_TimeZone_Index", DbType = "Int")]
        public System.Nullable<int> Mercury_TimeZone_Index
        {
            get
            {
                return this._Mercury_TimeZone_Index;
            }
            set
            {
                // The != here is a lifted nullable comparison: null against null is equal and
                // skips the assignment, while null against 5 is unequal, so 5 is stored.
                if ((this._Mercury_TimeZone_Index != value))
                {
                    this._Mercury_TimeZone_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TimeZoneMode_ID", DbType = "SmallInt NOT NULL")]
        public short TimeZoneMode_ID
        {
            get
            {
                return this._TimeZoneMode_ID;
            }
            set
            {
                if ((this._TimeZoneMode_ID != value))
                {
                    this._TimeZoneMode_ID = value;
                }
            }
        }

        /// <summary>
        /// NVarChar(255) with no NOT NULL, so the string may be null, and nothing in the setter
        /// enforces the 255-character length.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ComputerName", DbType = "NVarChar(255)")]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                // String != compares contents ordinally, so "PC1" and "pc1" count as different and
                // the second value is stored.
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Interval_ID", DbType = "SmallInt NOT NULL")]
        public short Interval_ID
        {
            get
            {
                return this._Interval_ID;
            }
            set
            {
                if ((this._Interval_ID != value))
                {
                    this._Interval_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DayMask", DbType = "SmallInt NOT NULL")]
        public short DayMask
        {
            get
            {
                return this._DayMask;
            }
            set
            {
                if ((this._DayMask != value))
                {
                    this._DayMask = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_StartTime", DbType = "Int")]
        public System.Nullable<int> StartTime
        {
            get
            {
                return this._StartTime;
            }
            set
            {
                if ((this._StartTime != value))
                {
                    this._StartTime = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_EndTime", DbType = "Int")]
        public System.Nullable<int> EndTime
        {
            get
            {
                return this._EndTime;
            }
            set
            {
                if ((this._EndTime != value))
                {
                    this._EndTime = value;
                }
            }
        }

        /// <summary>
        /// The last mapped column of the interval row; the getter returns the stored flag
        /// unchanged.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Enable", DbType = "Bit NOT NULL")]
        public bool Enable
        {
            get
            {
                return this._Enable;
            }
            set
            {
                if ((this._Enable != value))
                {
                    this._Enable = value;
                }
            }
        }
    }

    /// <summary>
    /// One result row for a holiday, combining the key columns with an index, a day mask, the date
    /// in both whole and split form, a duration and a computer name.
    /// </summary>
    public class ID_Command_1104Result
    {

        private short _SITE_ID;

        private short _Channel_ID;

        private short _SCP_ID;

        private short _HOLIDAY_ID;

        /// <summary>
        /// Nullable short from a nullable SmallInt, unlike the interval row's index, which is a
        /// nullable int.
        /// </summary>
        private System.Nullable<short> _Mercury_Holiday_Index;

        /// <summary>
        /// Nullable int here, against a non-null short of the same name in the interval row; a
        /// value above 32767 stored here would not fit that short.
        /// </summary>
        private System.Nullable<int> _DayMask;

        /// <summary>
        /// The whole date and the separate year, month and day columns are independent fields:
        /// nothing in this class keeps them consistent, so any of them may be null while others are
        /// set.
        /// </summary>
        private System.Nullable<System.DateTime> _Holiday_Date;

        private System.Nullable<int> _Holiday_Year;

        private System.Nullable<int> _Holiday_Month;

        private System.Nullable<int> _Holiday_Day;

        private System.Nullable<short> _Duration;

        private string _ComputerName;

        public ID_Command_1104Result()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SITE_ID", DbType = "SmallInt NOT NULL")]
        public short SITE_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Channel_ID", DbType = "SmallInt NOT NULL")]
        public short Channel_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt NOT NULL")]
        public short SCP_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_HOLIDAY_ID", DbType = "SmallInt NOT NULL")]
        public short HOLIDAY_ID
        {
            get
            {
                return this._HOLIDAY_ID;
            }
            set
            {
                if ((this._HOLIDAY_ID != value))
                {
                    this._HOLIDAY_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_Holiday_Index", DbType = "SmallInt")]
        public System.Nullable<short> Mercury_Holiday_Index
        {
            get
            {
                return this._Mercury_Holiday_Index;
            }
            set
            {
                if ((this._Mercury_Holiday_Index != value))
                {
                    this._Mercury_Holiday_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DayMask", DbType = "Int")]
        public System.Nullable<int> DayMask
        {
            get
            {
                return this._DayMask;
            }
            set
            {
                if ((this._DayMask != value))
                {
                    this._DayMask = value;
                }
            }
        }

        /// <summary>
        /// Maps a nullable DateTime column; a NULL date reads back as null rather than
        /// DateTime.MinValue.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Holiday_Date", DbType = "DateTime")]
        public System.Nullable<System.DateTime> Holiday_Date
        {
            get
            {
                return this._Holiday_Date;
            }
            set
            {
                // DateTime equality compares only ticks, so assigning the same instant with a
                // different Kind counts as equal and leaves the stored Kind unchanged.
                if ((this._Holiday_Date != value))
                {
                    this._Holiday_Date = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Holiday_Year", DbType = "Int")]
        public System.Nullable<int> Holiday_Year
        {
            get
            {
                return this._Holiday_Year;
            }
            set
            {
                if ((this._Holiday_Year != value))
                {
                    this._Holiday_Year = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Holiday_Month", DbType = "Int")]
        public System.Nullable<int> Holiday_Month
        {
            get
            {
                return this._Holiday_Month;
            }
            set
            {
                if ((this._Holiday_Month != value))
                {
                    this._Holiday_Month = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Holiday_Day", DbType = "Int")]
        public System.Nullable<int> Holiday_Day
        {
            get
            {
                return this._Holiday_Day;
            }
            set
            {
                if ((this._Holiday_Day != value))
                {
                    this._Holiday_Day = value;
                }
            }
        }

        /// <summary>
        /// Nullable SmallInt, so Duration holds a short or null and has no lower or upper bound of
        /// its own beyond the short range.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Duration", DbType = "SmallInt")]
        public System.Nullable<short> Duration
        {
            get
            {
                return this._Duration;
            }
            set
            {
                if ((this._Duration != value))
                {
                    this._Duration = value;
                }
            }
        }

        /// <summary>
        /// Same nullable NVarChar(255) column as in the interval row, mapped to its own backing
        /// field here.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ComputerName", DbType = "NVarChar(255)")]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                // As in the interval row, the ordinal string comparison means a value that differs
                // only in letter case still replaces the stored name.
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }

}
