/*
 * Holds one row of server information as nine string columns. Only DB is NOT NULL, marked
 * CanBeNull=false; the other eight are VarChar(30) and may be null. LINQ to SQL writes each value
 * into the private field named by Storage, matching columns by property name, except Level, which
 * names its column explicitly.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;

    public class ID_DBServerInfoResult {
        /// <summary>
        /// All nine fields are plain strings, so each one reads null until a row or a caller sets
        /// it.
        /// </summary>
        private string _DB;
        private string _Version;
        private string _Level;
        private string _Edition;
        private string _Engine;
        private string _Licnese;
        private string _Machine;
        private string _Instance;
        private string _Server;

        public ID_DBServerInfoResult() {
        }

        /// <summary>
        /// CanBeNull=false tells LINQ to SQL this column holds no NULLs; the database caps it at 10
        /// characters.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DB", DbType="VarChar(10) NOT NULL", CanBeNull=false)]
        public string DB {
            get {
                return this._DB;
            }
            set {
                if ((this._DB != value)) {
                    this._DB = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Version", DbType="VarChar(30)")]
        public string Version {
            get {
                return this._Version;
            }
            set {
                if ((this._Version != value)) {
                    this._Version = value;
                }
            }
        }

        /// <summary>
        /// Name="[Level]" names the result column explicitly, in bracketed SQL identifier form,
        /// rather than relying on the property name.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Name="[Level]", Storage="_Level", DbType="VarChar(30)")]
        public string Level {
            get {
                return this._Level;
            }
            set {
                if ((this._Level != value)) {
                    this._Level = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Edition", DbType="VarChar(30)")]
        public string Edition {
            get {
                return this._Edition;
            }
            set {
                if ((this._Edition != value)) {
                    this._Edition = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Engine", DbType="VarChar(30)")]
        public string Engine {
            get {
                return this._Engine;
            }
            set {
                if ((this._Engine != value)) {
                    this._Engine = value;
                }
            }
        }

        /// <summary>
        /// The column is matched by the property name exactly as spelled, Licnese, so renaming the
        /// property without adding a Name would break the mapping.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Licnese", DbType="VarChar(30)")]
        public string Licnese {
            get {
                return this._Licnese;
            }
            set {
                if ((this._Licnese != value)) {
                    this._Licnese = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Machine", DbType="VarChar(30)")]
        public string Machine {
            get {
                return this._Machine;
            }
            set {
                if ((this._Machine != value)) {
                    this._Machine = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Instance", DbType="VarChar(30)")]
        public string Instance {
            get {
                return this._Instance;
            }
            set {
                if ((this._Instance != value)) {
                    this._Instance = value;
                }
            }
        }

        /// <summary>
        /// VarChar is non-Unicode on the database side; the value still arrives here as an ordinary
        /// .NET string.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Server", DbType="VarChar(30)")]
        public string Server {
            get {
                return this._Server;
            }
            set {
                if ((this._Server != value)) {
                    this._Server = value;
                }
            }
        }
    }
}
