/*
 * Holds one LINQ to SQL result row that identifies a device path and its network details. The row
 * has an optional site ID, required channel, SCP, SIO and index shorts, a computer name, a MAC and
 * an IP address stored as nullable 64-bit integers, and a required addressing mode. The class is
 * declared partial, so further members may be declared elsewhere for the same type. LINQ to SQL
 * writes the private fields through Storage, and the properties only expose them.
 */
namespace TelmeVan.Premisys {
    
    
    public partial class ID_Command_128Result {
        
        /// <summary>
        /// SITE_ID is the only nullable short in the row; every other SmallInt column here is NOT
        /// NULL and maps to a plain short that defaults to 0.
        /// </summary>
        private System.Nullable<short> _SITE_ID;
        
        private short _Channel_ID;
        
        private short _SCP_ID;
        
        private short _SIO_ID;
        
        private short _Mercury_SIO_Index;
        
        private string _ComputerName;
        
        /// <summary>
        /// MacAddress and IpAddress come from BigInt columns as long? values and are kept as plain
        /// integers; nothing here formats them or converts them into address types.
        /// </summary>
        private System.Nullable<long> _MacAddress;
        
        private System.Nullable<long> _IpAddress;
        
        /// <summary>
        /// AddressingMode is a required short; this class gives its values no meaning and does not
        /// check their range.
        /// </summary>
        private short _AddressingMode;

        /// <summary>
        /// LINQ to SQL creates each row through this parameterless constructor.
        /// </summary>
        public ID_Command_128Result() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
        public System.Nullable<short> SITE_ID {
            get {
                return this._SITE_ID;
            }
            set {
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
        public short SIO_ID {
            get {
                return this._SIO_ID;
            }
            set {
                if ((this._SIO_ID != value)) {
                    this._SIO_ID = value;
                }
            }
        }

        /// <summary>
        /// Mercury_SIO_Index is stored apart from SIO_ID, and both are required; this class does
        /// not relate the two values.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_Index", DbType="SmallInt NOT NULL")]
        public short Mercury_SIO_Index {
            get {
                return this._Mercury_SIO_Index;
            }
            set {
                if ((this._Mercury_SIO_Index != value)) {
                    this._Mercury_SIO_Index = value;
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MacAddress", DbType="BigInt")]
        public System.Nullable<long> MacAddress {
            get {
                return this._MacAddress;
            }
            set {
                // Lifted != on long? treats null and 0 as different, so replacing a null
                // MacAddress with 0 does store the 0.
                if ((this._MacAddress != value)) {
                    this._MacAddress = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpAddress", DbType="BigInt")]
        public System.Nullable<long> IpAddress {
            get {
                return this._IpAddress;
            }
            set {
                if ((this._IpAddress != value)) {
                    this._IpAddress = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AddressingMode", DbType="SmallInt NOT NULL")]
        public short AddressingMode {
            get {
                return this._AddressingMode;
            }
            set {
                if ((this._AddressingMode != value)) {
                    this._AddressingMode = value;
                }
            }
        }
    }
}
