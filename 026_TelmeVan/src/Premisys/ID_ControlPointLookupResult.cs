/*
 * Holds one row of a control point lookup: a non-nullable SmallInt ControlPoint_ID plus nullable
 * Name and Description text, each filled by LINQ to SQL straight into the field named in its
 * ColumnAttribute Storage.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;

    public class ID_ControlPointLookupResult {
        private short _ControlPoint_ID;

        private string _Name;

        private string _Description;

        public ID_ControlPointLookupResult() {
        }

        /// <summary>
        /// NOT NULL maps to a plain short, so this ID reads 0 before a row fills it and cannot be
        /// null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ControlPoint_ID", DbType="SmallInt NOT NULL")]
        public short ControlPoint_ID {
            get {
                return this._ControlPoint_ID;
            }
            set {
                if ((this._ControlPoint_ID != value)) {
                    this._ControlPoint_ID = value;
                }
            }
        }

        /// <summary>
        /// Name and Description are both NVarChar(255) that allow NULL, so either one may come back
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
                if ((this._Description != value)) {
                    this._Description = value;
                }
            }
        }
    }
}
