/*
 * Holds one row describing a fileshare: an Int NOT NULL Fileshare_ID and three strings, Name,
 * Description and Directory, all declared NOT NULL with CanBeNull=false. LINQ to SQL fills the
 * field each Storage names from the column with the matching property name.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;

    public class ID_DefaultFileshareReadResult {
        /// <summary>
        /// Int NOT NULL maps to a plain int, so an unfilled instance reports ID 0.
        /// </summary>
        private int _Fileshare_ID;

        private string _Name;

        private string _Description;

        private string _Directory;

        public ID_DefaultFileshareReadResult() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Fileshare_ID", DbType="Int NOT NULL")]
        public int Fileshare_ID {
            get {
                return this._Fileshare_ID;
            }
            set {
                if ((this._Fileshare_ID != value)) {
                    this._Fileshare_ID = value;
                }
            }
        }

        /// <summary>
        /// CanBeNull=false describes the database column only; the string field still starts null
        /// in a new instance, and the setter accepts null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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

        /// <summary>
        /// Directory is a string of up to 255 characters in the database; the class does not check
        /// it or build any path from it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Directory", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
        public string Directory {
            get {
                return this._Directory;
            }
            set {
                if ((this._Directory != value)) {
                    this._Directory = value;
                }
            }
        }
    }
}
