/*
 * Describes one point in a LINQ to SQL result row, with the site, channel and controller it
 * belongs to. Each level has a required short ID and a Unicode name, and the point has a type and
 * a name. The row also has an int link flag, a bit default flag, and an optional link ID.
 * Namespace_ID is the only nullable identifier. LINQ to SQL writes the private fields through the
 * Storage names, and each setter only replaces a field when the new value differs.
 */
namespace TelmeVan.Premisys {
    
    
    public class ID_EnumPointsForPluginDeviceResult {
        
        /// <summary>
        /// Namespace_ID is nullable, while Node_ID, Site_ID, Channel_ID and Controller_ID are
        /// required SmallInt columns that map to plain shorts and start at 0 on an object built by
        /// hand.
        /// </summary>
        private System.Nullable<short> _Namespace_ID;
        
        private short _Node_ID;
        
        private short _Site_ID;
        
        /// <summary>
        /// The name columns are NVarChar(255) and map to strings that may be null; no length or
        /// content check is made on assignment.
        /// </summary>
        private string _Site_Name;
        
        private short _Channel_ID;
        
        private string _Channel_Name;
        
        private short _Controller_ID;
        
        private string _Controller_Name;
        
        /// <summary>
        /// Point_Type is held as free text from an NVarChar(255) column, not as a numeric code, so
        /// comparisons against it are string comparisons.
        /// </summary>
        private string _Point_Type;
        
        private string _Point_Name;
        
        /// <summary>
        /// IsLinked comes from an Int NOT NULL column and stays an int, so it can hold values other
        /// than 0 and 1. Only IsDefault, from a Bit column, becomes a bool.
        /// </summary>
        private int _IsLinked;
        
        private bool _IsDefault;
        
        /// <summary>
        /// Link_ID is a nullable int; nothing here requires it to be set when IsLinked is nonzero,
        /// or to be null when IsLinked is zero.
        /// </summary>
        private System.Nullable<int> _Link_ID;

        /// <summary>
        /// LINQ to SQL needs this parameterless constructor to create each row.
        /// </summary>
        public ID_EnumPointsForPluginDeviceResult() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Namespace_ID", DbType="SmallInt")]
        public System.Nullable<short> Namespace_ID {
            get {
                return this._Namespace_ID;
            }
            set {
                if ((this._Namespace_ID != value)) {
                    this._Namespace_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
        public short Node_ID {
            get {
                return this._Node_ID;
            }
            set {
                if ((this._Node_ID != value)) {
                    this._Node_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Site_ID", DbType="SmallInt NOT NULL")]
        public short Site_ID {
            get {
                return this._Site_ID;
            }
            set {
                if ((this._Site_ID != value)) {
                    this._Site_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Site_Name", DbType="NVarChar(255)")]
        public string Site_Name {
            get {
                return this._Site_Name;
            }
            set {
                if ((this._Site_Name != value)) {
                    this._Site_Name = value;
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_Name", DbType="NVarChar(255)")]
        public string Channel_Name {
            get {
                return this._Channel_Name;
            }
            set {
                if ((this._Channel_Name != value)) {
                    this._Channel_Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Controller_ID", DbType="SmallInt NOT NULL")]
        public short Controller_ID {
            get {
                return this._Controller_ID;
            }
            set {
                if ((this._Controller_ID != value)) {
                    this._Controller_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Controller_Name", DbType="NVarChar(255)")]
        public string Controller_Name {
            get {
                return this._Controller_Name;
            }
            set {
                if ((this._Controller_Name != value)) {
                    this._Controller_Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Point_Type", DbType="NVarChar(255)")]
        public string Point_Type {
            get {
                return this._Point_Type;
            }
            set {
                // String != compares content, so assigning an equal string keeps the existing
                // instance, while null and an empty string count as different and the second one
                // is stored.
                if ((this._Point_Type != value)) {
                    this._Point_Type = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Point_Name", DbType="NVarChar(255)")]
        public string Point_Name {
            get {
                return this._Point_Name;
            }
            set {
                if ((this._Point_Name != value)) {
                    this._Point_Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsLinked", DbType="Int NOT NULL")]
        public int IsLinked {
            get {
                return this._IsLinked;
            }
            set {
                if ((this._IsLinked != value)) {
                    this._IsLinked = value;
                }
            }
        }

        /// <summary>
        /// Bit NOT NULL maps to bool, so a row always gives true or false here and never null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsDefault", DbType="Bit NOT NULL")]
        public bool IsDefault {
            get {
                return this._IsDefault;
            }
            set {
                if ((this._IsDefault != value)) {
                    this._IsDefault = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Link_ID", DbType="Int")]
        public System.Nullable<int> Link_ID {
            get {
                return this._Link_ID;
            }
            set {
                if ((this._Link_ID != value)) {
                    this._Link_ID = value;
                }
            }
        }
    }
}
