/*
 * Keeps an in-memory list of ServicesSpec objects and gives the base manager the stored procedure
 * names and SQL parameters for create, read, update and delete. Specs enter the list through
 * CreateUnsaved or LoadAll. Delete removes a spec from the list after the base delete. Create and
 * update share the name, type name and assembly name parameters. Create adds the key as an output
 * parameter, while update sends it as an input.
 */
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Services.Meta {
    public class ServicesSpecManager : ServicesUnparentedMetaManagerBase,
                                  System.Collections.Generic.IEnumerable<ServicesSpec>,
                                  System.Collections.IEnumerable {
        public ServicesSpecManager(IServicesMetaContext metaContext)
            : base(metaContext) {
                _members = new System.Collections.Generic.List<ServicesSpec>();
        }

        #region Operations
        public void Save(ServicesSpec services) {
            base.Save(services);
        }
        /// <summary>
        /// The new spec joins the list before any save, so it is counted and enumerated while its
        /// ID is still -1.
        /// </summary>
        public ServicesSpec CreateUnsaved() {
            ServicesSpec newMember = new ServicesSpec(Context);
            newMember.Manager = this;
            _members.Add(newMember);

            return newMember;
        }
        /// <summary>
        /// Wrapper over CreateUnsaved with the base return type, so it also adds the spec to the
        /// list.
        /// </summary>
        public override ServicesMetaMemberBase CreateUnsavedBase() {
            return CreateUnsaved();
        }
        protected override string Create_StoredProcedureName {
            get {
                return "ID_ServicesSpecCreate";
            }
        }
        /// <summary>
        /// Matches the name of the output parameter added in Create_AddParameters.
        /// </summary>
        protected override string Create_StoredProcedurePrimaryKeyName {
            get {
                return "@ServicesSpec_ID";
            }
        }
        protected override void Create_AddParameters(
            ServicesMetaMemberBase metaBase, System.Data.SqlClient.SqlCommand command) {
            
            ServicesSpec services = (ServicesSpec)metaBase;

            // Output direction: the create procedure fills in the key rather than receiving it.
            SqlParameter pk = new SqlParameter("@ServicesSpec_ID", SqlDbType.Int);
            pk.Direction = ParameterDirection.Output;
            command.Parameters.Add(pk);

            CreateUpdate_AddCommonParameters(services, command);
        }
        protected override string Update_StoredProcedureName {
            get {
                return "ID_ServicesSpecUpdate";
            }
        }
        protected override ServicesMetaMemberBase Instantiate(System.Data.SqlClient.SqlDataReader reader) {
            ServicesSpec newMember = new ServicesSpec(Context, reader);
            newMember.Manager = this;
            return newMember;
        }
        protected override void Update_AddParameters(
            ServicesMetaMemberBase metaBase, System.Data.SqlClient.SqlCommand command) {

            ServicesSpec services = (ServicesSpec)metaBase;

            // Update identifies the row by the spec's current ID, passed as an input parameter.
            SqlParamHelper.SetInt(command, services.ServicesSpec_ID, "@ServicesSpec_ID", SqlDbType.Int);

            CreateUpdate_AddCommonParameters(services, command);
        }
        private static void CreateUpdate_AddCommonParameters(
            ServicesSpec services, System.Data.SqlClient.SqlCommand command) {
            SqlParamHelper.SetString(command, services.Name,             "@Name",             SqlDbType.NVarChar);
            SqlParamHelper.SetString(command, services.TypeName,         "@TypeName",         SqlDbType.NVarChar);
            SqlParamHelper.SetString(command, services.AssemblyName,     "@AssemblyName",     SqlDbType.NVarChar);
        }

        #region Load
        /// <summary>
        /// Each row becomes a new spec appended to the list. Existing specs are not cleared, so
        /// loading the same table twice gives duplicates.
        /// </summary>
        public void LoadAll(System.Data.DataTable table) {
            foreach(DataRow row in table.Rows) {
                ServicesSpec newMember = new ServicesSpec(Context, row);
                newMember.Manager = this;
                _members.Add(newMember);
            }
        }
        /// <summary>
        /// The cast assumes the base Load returns a spec built by Instantiate, which attaches this
        /// manager but does not add the spec to the list.
        /// </summary>
        public ServicesSpec Get(int primaryKey) {
            return (ServicesSpec)Load(primaryKey);
        }
        protected override string Load_StoredProcedureName {
            get {
                return "ID_ServicesSpecRead";
            }
        }
        protected override void    Load_AddParameters(SqlCommand command, int primaryKey) {
            SqlParamHelper.SetInt(command, primaryKey, "@ServicesSpec_ID", SqlDbType.Int);
        }
        #endregion Load

        /// <summary>
        /// The spec is removed from the list only after the database delete, so if base.Delete
        /// throws, the spec stays listed.
        /// </summary>
        public void Delete(ServicesSpec services) {
            base.Delete(services);
            _members.Remove(services);
        }
        protected override string Delete_StoredProcedureName {
            get {
                return "ID_ServicesSpecDelete";
            }
        }
        protected override void Delete_AddParameters(
            ServicesMetaMemberBase services, System.Data.SqlClient.SqlCommand command) {
            SqlParamHelper.SetInt(command, services.PrimaryKey,  "@ServicesSpec_ID", SqlDbType.Int);
        }

        #endregion Operations

        #region State
        public int MemberCount { get { return _members.Count; } }

        #region LoadState

        /// <summary>
        /// Searches only the in-memory list, with no database read, and returns null when nothing
        /// matches. Unsaved specs all have ID -1, so looking up -1 returns the first of them.
        /// </summary>
        public ServicesSpec GetLoadedServices(int primaryKey) {
            foreach(ServicesSpec item in _members) {
                if(item.PrimaryKey == primaryKey) {
                    return item;
                }
            }
            return null;
        }

        #endregion LoadState

        /// <summary>
        /// Both enumerators come straight from the list, so changing the list during enumeration
        /// makes them throw.
        /// </summary>
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return _members.GetEnumerator();
        }
        System.Collections.Generic.IEnumerator<ServicesSpec> System.Collections.Generic.IEnumerable<ServicesSpec>.GetEnumerator() {
            return _members.GetEnumerator();
        }
        #endregion State

        private System.Collections.Generic.List<ServicesSpec> _members;
    }
}
