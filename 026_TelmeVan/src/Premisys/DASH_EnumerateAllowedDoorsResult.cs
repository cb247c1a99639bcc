/*
 * Carries one LINQ to SQL result row describing a named node. It has a required namespace and node
 * ID pair, a Unicode name, and an optional pair of parent namespace and node IDs. The five
 * properties only store and return their private fields, which LINQ to SQL fills directly through
 * each Column attribute's Storage.
 */
namespace TelmeVan.Premisys {
    
    
    public class DASH_EnumerateAllowedDoorsResult {
        
        /// <summary>
        /// NameSpace_ID and Node_ID are plain shorts because the columns are SmallInt NOT NULL, so
        /// an object built by hand starts with both at 0.
        /// </summary>
        private short _NameSpace_ID;
        
        private short _Node_ID;
        
        private string _Name;
        
        /// <summary>
        /// The parent pair is nullable. A row whose parent columns are NULL keeps both as null, and
        /// nothing here requires the two to be null or set together.
        /// </summary>
        private System.Nullable<short> _Parent_Node_ID;
        
        private System.Nullable<short> _Parent_NameSpace_ID;

        /// <summary>
        /// Parameterless so that LINQ to SQL can create the object before it writes the fields.
        /// </summary>
        public DASH_EnumerateAllowedDoorsResult() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
        public short NameSpace_ID {
            get {
                return this._NameSpace_ID;
            }
            set {
                // Comparing before assigning means that setting the same value does nothing; no
                // notification is raised either way.
                if ((this._NameSpace_ID != value)) {
                    this._NameSpace_ID = value;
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

        /// <summary>
        /// NVarChar(255) allows up to 255 Unicode characters; the property itself does not check
        /// length.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
        public string Name {
            get {
                return this._Name;
            }
            set {
                if ((this._Name != value)) {
                    this._Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Parent_Node_ID", DbType="SmallInt")]
        public System.Nullable<short> Parent_Node_ID {
            get {
                return this._Parent_Node_ID;
            }
            set {
                if ((this._Parent_Node_ID != value)) {
                    this._Parent_Node_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Parent_NameSpace_ID", DbType="SmallInt")]
        public System.Nullable<short> Parent_NameSpace_ID {
            get {
                return this._Parent_NameSpace_ID;
            }
            set {
                if ((this._Parent_NameSpace_ID != value)) {
                    this._Parent_NameSpace_ID = value;
                }
            }
        }
    }
}
