/*
 * Holds one row of a display state lookup: a non-nullable SmallInt Display_State_ID with optional
 * Name and Description text, each filled by LINQ to SQL into the field named by its
 * ColumnAttribute Storage.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;

    public class ID_DisplayStateLookupResult {
        private short _Display_State_ID;

        private string _Name;

        private string _Description;

        public ID_DisplayStateLookupResult() {
        }

        /// <summary>
        /// NOT NULL maps to a plain short, so the ID reads 0 before a row fills it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt NOT NULL")]
        public short Display_State_ID {
            get {
                return this._Display_State_ID;
            }
            set {
                if ((this._Display_State_ID != value)) {
                    this._Display_State_ID = value;
                }
            }
        }

        /// <summary>
        /// Name and Description are NVarChar(255) columns that allow NULL, so either may come back
        /// null.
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
        public string Description {
            get {
                return this._Description;
            }
            set {
                // String != compares contents, so assigning an equal description skips the store.
                if ((this._Description != value)) {
                    this._Description = value;
                }
            }
        }
    }
}
