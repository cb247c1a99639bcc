/*
 * Holds one LINQ to SQL result row pairing a required ACR_ID with an optional TimeZone_ID. Both
 * are SmallInt columns stored in private fields that LINQ to SQL fills through Storage.
 */
namespace TelmeVan.Premisys {
    
    
    public class ID_AccessGroupRalvariaReaderAssignmentsResult {
        
        private short _ACR_ID;
        
        /// <summary>
        /// TimeZone_ID is null when its column is NULL. ACR_ID cannot be null, because SmallInt NOT
        /// NULL maps to a plain short.
        /// </summary>
        private System.Nullable<short> _TimeZone_ID;

        public ID_AccessGroupRalvariaReaderAssignmentsResult() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ACR_ID", DbType="SmallInt NOT NULL")]
        public short ACR_ID {
            get {
                return this._ACR_ID;
            }
            set {
                if ((this._ACR_ID != value)) {
                    this._ACR_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimeZone_ID", DbType="SmallInt")]
        public System.Nullable<short> TimeZone_ID {
            get {
                return this._TimeZone_ID;
            }
            set {
                if ((this._TimeZone_ID != value)) {
                    this._TimeZone_ID = value;
                }
            }
        }
    }
}
