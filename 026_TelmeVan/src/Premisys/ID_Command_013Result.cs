/*
 * Holds one row of a query result as a plain data object for LINQ to SQL. Each public property
 * carries a ColumnAttribute that names its private backing field and the column's SQL type. When
 * rows are read, LINQ to SQL builds an instance through the parameterless constructor. Because
 * Storage is given, it writes column values straight into those fields instead of going through
 * the setters. Callers then read the properties. Setting one only stores the value when it
 * differs, with no events, validation or tracking. Columns marked NOT NULL are typed as plain
 * short or int. The others are nullable value types or strings, so only they can report a missing
 * value as null.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System;
    
    
    /// <summary>
    /// The class has no key, associations or change notification, so instances act as read-only
    /// snapshots of a result row rather than as entities that can be updated and submitted back.
    /// </summary>
    public class ID_Command_013Result {
        
        /// <summary>
        /// Nullable&lt;short&gt; matches a SmallInt column that allows NULL. HasValue is false when
        /// the row held NULL, and reading .Value in that case throws InvalidOperationException.
        /// </summary>
        private System.Nullable<short> _SITE_ID;
        
        /// <summary>
        /// A plain short here pairs with a "SmallInt NOT NULL" column, so the field always holds a
        /// number; a freshly constructed instance that was never filled from a row holds 0.
        /// </summary>
        private short _Channel_ID;
        
        private short _SCP_ID;
        
        private System.Nullable<short> _SCPType_ID;
        
        /// <summary>
        /// Int maps to a 32-bit int, while the SmallInt fields hold only -32768 to 32767. Widening
        /// this one to short would overflow on larger stored values.
        /// </summary>
        private int _GMT_Offset;
        
        private short _GMT_ID;
        
        private System.Nullable<short> _DSTId;
        
        private System.Nullable<int> _PollDelay;
        
        private System.Nullable<short> _PhysicalAddress;
        
        private System.Nullable<short> _RetryCount;
        
        /// <summary>
        /// String fields default to null on a new instance and stay null when the column is NULL,
        /// so callers must check for null before trimming or comparing contents.
        /// </summary>
        private string _CommString;
        
        private string _PswdString;
        
        private System.Nullable<int> _OfflineTime;
        
        private System.Nullable<short> _AltPortNumber;
        
        private System.Nullable<short> _AltPortEnable;
        
        private System.Nullable<short> _AltPortCommAccess;
        
        private System.Nullable<short> _AltPortRetryCount;
        
        private System.Nullable<int> _AltPortPollDelay;
        
        private string _AltPortCommString;
        
        private System.Nullable<short> _MSPPort;
        
        private System.Nullable<short> _SIODriver;
        
        private System.Nullable<short> _MSPReplyTimeout;
        
        private System.Nullable<int> _MSPBaudRate;
        
        private short _CommType_ID;
        
        private string _ComputerName;

        /// <summary>
        /// LINQ to SQL needs a public parameterless constructor to create result objects before
        /// filling their fields, so this must stay even though it does nothing.
        /// </summary>
        public ID_Command_013Result() {
        }
        /// <summary>
        /// Storage tells LINQ to SQL to read and write _SITE_ID directly. Renaming the field
        /// without updating this string breaks mapping at run time, not at compile time.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
        public System.Nullable<short> SITE_ID {
            get {
                return this._SITE_ID;
            }
            set {
                // For Nullable<short>, != is lifted. null compared with null counts as equal, so
                // nothing is assigned. null compared with 5 counts as different, so 5 is stored.
                // Since nothing else happens on change, the check only skips a redundant write.
                if ((this._SITE_ID != value)) {
                    this._SITE_ID = value;
                }
            }
        }
        
        /// <summary>
        /// NOT NULL in DbType matches the non-nullable property type. Changing one without the
        /// other makes the mapping disagree with the column.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
        public short Channel_ID {
            get {
                return this._Channel_ID;
            }
            set {
                if ((this._Channel_ID != value)) {
                    this._Channel_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
        public short SCP_ID {
            get {
                return this._SCP_ID;
            }
            set {
                if ((this._SCP_ID != value)) {
                    this._SCP_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPType_ID", DbType="SmallInt")]
        public System.Nullable<short> SCPType_ID {
            get {
                return this._SCPType_ID;
            }
            set {
                if ((this._SCPType_ID != value)) {
                    this._SCPType_ID = value;
                }
            }
        }
        
        /// <summary>
        /// Unlike the SmallInt identifiers around it, this column is Int NOT NULL, which is why it
        /// is the only non-nullable int property.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Offset", DbType="Int NOT NULL")]
        public int GMT_Offset {
            get {
                return this._GMT_Offset;
            }
            set {
                if ((this._GMT_Offset != value)) {
                    this._GMT_Offset = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_ID", DbType="SmallInt NOT NULL")]
        public short GMT_ID {
            get {
                return this._GMT_ID;
            }
            set {
                if ((this._GMT_ID != value)) {
                    this._GMT_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DSTId", DbType="SmallInt")]
        public System.Nullable<short> DSTId {
            get {
                return this._DSTId;
            }
            set {
                if ((this._DSTId != value)) {
                    this._DSTId = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PollDelay", DbType="Int")]
        public System.Nullable<int> PollDelay {
            get {
                return this._PollDelay;
            }
            set {
                if ((this._PollDelay != value)) {
                    this._PollDelay = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PhysicalAddress", DbType="SmallInt")]
        public System.Nullable<short> PhysicalAddress {
            get {
                return this._PhysicalAddress;
            }
            set {
                if ((this._PhysicalAddress != value)) {
                    this._PhysicalAddress = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RetryCount", DbType="SmallInt")]
        public System.Nullable<short> RetryCount {
            get {
                return this._RetryCount;
            }
            set {
                if ((this._RetryCount != value)) {
                    this._RetryCount = value;
                }
            }
        }
        
        /// <summary>
        /// NChar(32) is fixed-length, so SQL Server pads stored values with trailing spaces to 32
        /// characters. A value written as "COM1" comes back as "COM1" followed by 28 spaces.
        /// Comparisons against unpadded text need TrimEnd first.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CommString", DbType="NChar(32)")]
        public string CommString {
            get {
                return this._CommString;
            }
            set {
                // For strings, != compares contents ordinally, so assigning an equal but different
                // string instance leaves the stored reference unchanged.
                if ((this._CommString != value)) {
                    this._CommString = value;
                }
            }
        }
        
        /// <summary>
        /// NVarChar(16) is variable-length, so unlike CommString no padding is added. The column
        /// itself holds at most 16 characters.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PswdString", DbType="NVarChar(16)")]
        public string PswdString {
            get {
                return this._PswdString;
            }
            set {
                if ((this._PswdString != value)) {
                    this._PswdString = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OfflineTime", DbType="Int")]
        public System.Nullable<int> OfflineTime {
            get {
                return this._OfflineTime;
            }
            set {
                if ((this._OfflineTime != value)) {
                    this._OfflineTime = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortNumber", DbType="SmallInt")]
        public System.Nullable<short> AltPortNumber {
            get {
                return this._AltPortNumber;
            }
            set {
                if ((this._AltPortNumber != value)) {
                    this._AltPortNumber = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortEnable", DbType="SmallInt")]
        public System.Nullable<short> AltPortEnable {
            get {
                return this._AltPortEnable;
            }
            set {
                if ((this._AltPortEnable != value)) {
                    this._AltPortEnable = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortCommAccess", DbType="SmallInt")]
        public System.Nullable<short> AltPortCommAccess {
            get {
                return this._AltPortCommAccess;
            }
            set {
                if ((this._AltPortCommAccess != value)) {
                    this._AltPortCommAccess = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortRetryCount", DbType="SmallInt")]
        public System.Nullable<short> AltPortRetryCount {
            get {
                return this._AltPortRetryCount;
            }
            set {
                if ((this._AltPortRetryCount != value)) {
                    this._AltPortRetryCount = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortPollDelay", DbType="Int")]
        public System.Nullable<int> AltPortPollDelay {
            get {
                return this._AltPortPollDelay;
            }
            set {
                if ((this._AltPortPollDelay != value)) {
                    this._AltPortPollDelay = value;
                }
            }
        }
        
        /// <summary>
        /// Same fixed-length NChar(32) type as CommString, so values read here are also
        /// right-padded with spaces to 32 characters.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortCommString", DbType="NChar(32)")]
        public string AltPortCommString {
            get {
                return this._AltPortCommString;
            }
            set {
                if ((this._AltPortCommString != value)) {
                    this._AltPortCommString = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPPort", DbType="SmallInt")]
        public System.Nullable<short> MSPPort {
            get {
                return this._MSPPort;
            }
            set {
                if ((this._MSPPort != value)) {
                    this._MSPPort = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIODriver", DbType="SmallInt")]
        public System.Nullable<short> SIODriver {
            get {
                return this._SIODriver;
            }
            set {
                if ((this._SIODriver != value)) {
                    this._SIODriver = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPReplyTimeout", DbType="SmallInt")]
        public System.Nullable<short> MSPReplyTimeout {
            get {
                return this._MSPReplyTimeout;
            }
            set {
                if ((this._MSPReplyTimeout != value)) {
                    this._MSPReplyTimeout = value;
                }
            }
        }
        
        /// <summary>
        /// MSPBaudRate is one of the few Int columns. Typical serial rates above 32767, such as
        /// 115200, would not fit the SmallInt type used by the neighbouring MSP fields.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPBaudRate", DbType="Int")]
        public System.Nullable<int> MSPBaudRate {
            get {
                return this._MSPBaudRate;
            }
            set {
                if ((this._MSPBaudRate != value)) {
                    this._MSPBaudRate = value;
                }
            }
        }
        
        /// <summary>
        /// CommType_ID is one of the columns typed as NOT NULL, so it is a plain short and never
        /// reports a missing value.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CommType_ID", DbType="SmallInt NOT NULL")]
        public short CommType_ID {
            get {
                return this._CommType_ID;
            }
            set {
                if ((this._CommType_ID != value)) {
                    this._CommType_ID = value;
                }
            }
        }
        
        /// <summary>
        /// NVarChar(255) returns values without padding, so the string reads back exactly as
        /// stored. Null means the column held NULL.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
        public string ComputerName {
            get {
                return this._ComputerName;
            }
            set {
                if ((this._ComputerName != value)) {
                    this._ComputerName = value;
                }
            }
        }
    }
}
