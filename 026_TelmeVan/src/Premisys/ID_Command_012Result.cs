/*
 * Holds one row of a LINQ to SQL query result, with one property per column, each mapped by
 * ColumnAttribute to a private backing field. When rows are read, LINQ to SQL writes straight into
 * the fields named in each Storage setting, so the setters run only when other code assigns
 * values. Each setter stores a value only when it differs from the current one and raises no
 * change notification, so the object keeps no change tracking of its own.
 */
namespace TelmeVan.Premisys {
    
    
    public class ID_Command_012Result {
        
        private short _SITE_ID;
        
        private short _Channel_ID;
        
        /// <summary>
        /// Can be null, since its column has no NOT NULL constraint; the setter's != compares
        /// string contents rather than references.
        /// </summary>
        private string _ComputerName;
        
        private short _CommType_ID;
        
        /// <summary>
        /// Nullable because the column allows SQL NULL; the lifted != in the setter treats two
        /// nulls as equal, so assigning null over null stores nothing, while assigning null over 3
        /// stores null.
        /// </summary>
        private System.Nullable<short> _RTSMode_ID;
        
        private System.Nullable<int> _BaudRate_ID;
        
        private short _PortNumber;
        
        private int _SCPReplyTimeout;
        
        private int _TCPRetryConnectInterval;
        
        private string _ModemName;
        
        /// <summary>
        /// LINQ to SQL needs a parameterless constructor to create each row object before it fills
        /// the fields.
        /// </summary>
        public ID_Command_012Result() {
        }
        
        /// <summary>
        /// NOT NULL columns map to non-nullable value types, so a row read from the database
        /// supplies a real value for each of them.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
        public short SITE_ID {
            get {
                return this._SITE_ID;
            }
            set {
                // Equal values are skipped; because no event is raised, this check only avoids a
                // redundant write.
                if ((this._SITE_ID != value)) {
                    this._SITE_ID = value;
                }
            }
        }
        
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RTSMode_ID", DbType="SmallInt")]
        public System.Nullable<short> RTSMode_ID {
            get {
                return this._RTSMode_ID;
            }
            set {
                if ((this._RTSMode_ID != value)) {
                    this._RTSMode_ID = value;
                }
            }
        }
        
        /// <summary>
        /// Int rather than SmallInt like the other ID columns, and nullable; when the column is
        /// NULL, HasValue is false and reading .Value throws, so check HasValue or use
        /// GetValueOrDefault first.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BaudRate_ID", DbType="Int")]
        public System.Nullable<int> BaudRate_ID {
            get {
                return this._BaudRate_ID;
            }
            set {
                if ((this._BaudRate_ID != value)) {
                    this._BaudRate_ID = value;
                }
            }
        }
        
        /// <summary>
        /// Held as a short, so the setter accepts any value from -32768 to 32767 without range
        /// checks.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PortNumber", DbType="SmallInt NOT NULL")]
        public short PortNumber {
            get {
                return this._PortNumber;
            }
            set {
                if ((this._PortNumber != value)) {
                    this._PortNumber = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPReplyTimeout", DbType="Int NOT NULL")]
        public int SCPReplyTimeout {
            get {
                return this._SCPReplyTimeout;
            }
            set {
                if ((this._SCPReplyTimeout != value)) {
                    this._SCPReplyTimeout = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TCPRetryConnectInterval", DbType="Int NOT NULL")]
        public int TCPRetryConnectInterval {
            get {
                return this._TCPRetryConnectInterval;
            }
            set {
                if ((this._TCPRetryConnectInterval != value)) {
                    this._TCPRetryConnectInterval = value;
                }
            }
        }
        
        /// <summary>
        /// NChar(64) is fixed-length, so SQL Server pads stored text with trailing spaces: a stored
        /// "ABC" comes back as ABC followed by 61 spaces.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ModemName", DbType="NChar(64)")]
        public string ModemName {
            get {
                return this._ModemName;
            }
            set {
                if ((this._ModemName != value)) {
                    this._ModemName = value;
                }
            }
        }
    }
}
