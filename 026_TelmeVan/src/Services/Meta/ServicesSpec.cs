/*
 * Holds one service spec record: an integer ID plus name, type name and assembly name strings. It
 * is built blank, from explicit values, or from a data reader or data row, whose named columns
 * SetState reads. Save and Delete first check that a manager is attached, then pass the object to
 * that ServicesSpecManager.
 */
namespace TelmeVan.Services.Meta {
    public class ServicesSpec : ServicesUnparentedMetaMemberBase, TelmeVan.ObjectItems.IShortCaption_get {
        /// <summary>
        /// Starts with ID -1 and null strings. The manager's CreateUnsaved builds new specs through
        /// this constructor.
        /// </summary>
        public ServicesSpec(IServicesMetaContext context)
            : this(context,
                   -1, null, null, null) { }

        public ServicesSpec(IServicesMetaContext context,
                            int servicesSpec_ID, string name, string typeName, string assemblyName)
            : base(context) {
            _servicesSpec_ID= servicesSpec_ID;
            _name           = name;
            _typeName       = typeName;
            _assemblyName   = assemblyName;
        }
        /// <summary>
        /// Both data constructors rely on SetState, so a reader and a row need the same column
        /// names.
        /// </summary>
        public ServicesSpec(IServicesMetaContext context, System.Data.SqlClient.SqlDataReader reader) : base(context) {
            SetState(reader);
        }

        public ServicesSpec(IServicesMetaContext context, System.Data.DataRow row) : base(context) {
            SetState(row);
        }

        /// <summary>
        /// Casts the base manager, so this getter throws InvalidCastException if a manager of
        /// another type was assigned.
        /// </summary>
        public ServicesSpecManager Manager { get { return (ServicesSpecManager)base.Manager; }
                                             set { base.Manager = value; }
        }

        public int    ServicesSpec_ID   { get { return _servicesSpec_ID; } }
        public string Name              { get { return _name; }
                                          set { _name = value; }
        }
        private int _servicesSpec_ID;
        private string _name;
        private string _typeName;
        private string _assemblyName;
        public string TypeName {
            get {
                return _typeName;
            }
            set {
                _typeName = value;
            }
        }
        public string AssemblyName {
            get {
                return _assemblyName;
            }
            set {
                _assemblyName = value;
            }
        }
        public string ShortCaption {
            get {
                return Name;
            }
        }
        /// <summary>
        /// For example, ID 7, name Foo, type Bar and assembly Baz give "Spec: ID=7 Foo  (Bar,
        /// Baz)", with two spaces before the parenthesis.
        /// </summary>
        public override string Caption {
            get {
                return string.Format("Spec: ID={0} {1}  ({2}, {3})",
                    PrimaryKey,
                    Name,
                    TypeName,
                    AssemblyName);
            }
        }
        public override void Save() {
            AssertManager();
            Manager.Save(this);
        }
        public override void Delete() {
            AssertManager();
            Manager.Delete(this);
        }

        public override int PrimaryKey { get { return ServicesSpec_ID; } }
        /// <summary>
        /// Lets saving code store a newly obtained key, since ServicesSpec_ID has no setter.
        /// </summary>
        public override void SetPrimaryKeyFromSave(int key) {
            _servicesSpec_ID=key;
        }
        /// <summary>
        /// Column names must match exactly. Converting each value, including database nulls, is
        /// left to SqlParamHelper.
        /// </summary>
        protected override void SetState(TelmeVan.Collections.Generic.IIndexibleValue_get<string, object> provider) {
            _servicesSpec_ID   = TelmeVan.Data.SqlClient.SqlParamHelper.GetInt   (provider["ServicesSpec_ID"]);
            _name              = TelmeVan.Data.SqlClient.SqlParamHelper.GetString(provider["Name"          ]);
            _typeName          = TelmeVan.Data.SqlClient.SqlParamHelper.GetString(provider["TypeName"      ]);
            _assemblyName      = TelmeVan.Data.SqlClient.SqlParamHelper.GetString(provider["AssemblyName"  ]);
        }



    }
}
