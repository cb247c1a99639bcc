/*
 * Keeps the constructor arguments of one parent ServicesServerServices and provides the stored
 * procedure names and parameters its base class uses for create, read, update and delete.
 * LoadAllForParent copies in only the DataTable rows whose ServicesServerServices_ID matches the
 * given ID, and CreateUnsaved stamps each new argument with the current Parent's key, so Parent
 * must be set before it is called. GetObjectArgPackage turns the stored text values into typed
 * objects in list order by parsing each argument's DbTypeString as a TypeCode name. DeleteAll
 * deletes every member in the database and empties the list.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Collections.Generic;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Services.Meta
{
    /// <summary>
    /// This manager manages service constructor args.
    /// This meta-manager is a bit like an ObjectItem child class in this 
    /// respect: access to child objects is done through explicit references
    /// in the members rather than looking up members in the manager itself 
    /// as done with other managers (e.g., the network manager, etc.).
    /// </summary>
    public class ServicesConstructorArgManager : ServicesParentedMetaManagerBase, IEnumerable<ServicesConstructorArg>, System.Collections.IEnumerable
    {
        #region Data

        /// <summary>
        /// A list of all the members in this manager.
        /// </summary>
        private IList<ServicesConstructorArg> _members;

        #endregion
        #region Ctors

        /// <summary>
        /// Parent is null after construction, set so by ServicesParentedMetaManagerBase, until a
        /// caller assigns it.
        /// </summary>
        public ServicesConstructorArgManager(IServicesMetaContext metaContext)
            : base(metaContext)
        {
            _members = new List<ServicesConstructorArg>();
        }
        #endregion

        #region Properties

        /// <summary>
        /// The getter casts, so a parent of another meta type stored through the base property
        /// makes it throw InvalidCastException.
        /// </summary>
        public new ServicesServerServices Parent
        {
            get { return (ServicesServerServices)base.Parent; }
            set { base.Parent = value; }
        }
        #endregion

        #region Methods

        public void Save(ServicesConstructorArg arg)
        {
            base.Save(arg);
        }

        public ServicesConstructorArg CreateUnsaved()
        {
            var arg = new ServicesConstructorArg(Context);

            arg.Manager = this;
            // Throws NullReferenceException if Parent is unset. The key is copied once, so a later
            // change of Parent does not update arguments already created.
            arg.ServicesServerServices_ID = Parent.PrimaryKey;

            _members.Add(arg);
            return arg;
        }

        public override ServicesMetaMemberBase CreateUnsavedBase()
        {
            return CreateUnsaved();
        } 
        #endregion

        #region C-R-U-D

        #region CREATE

        protected override string Create_StoredProcedureName
        {
            get { return "ID_ServicesConstructorArgCreate"; }
        }

        protected override string Create_StoredProcedurePrimaryKeyName
        {
            get { return "@ServicesConstructorArg_ID"; }
        }

        /// <summary>
        /// Same scheme as the channel type manager: an Int output parameter receives the new key,
        /// then the shared parameters follow.
        /// </summary>
        protected override void Create_AddParameters(
            ServicesMetaMemberBase metaBase, SqlCommand command)
        {
            var arg = (ServicesConstructorArg)metaBase;

            { // Set primary key
                var param = new SqlParameter(
                    Create_StoredProcedurePrimaryKeyName,
                    System.Data.SqlDbType.Int);

                param.Direction = System.Data.ParameterDirection.Output;

                command.Parameters.Add(param);
            }

            CreateUpdate_AddCommonParameters(arg, command);
        }


        #endregion

        #region UPDATE

        protected override string Update_StoredProcedureName
        {
            get { return "ID_ServicesConstructorArgUpdate"; }
        }

        protected override ServicesMetaMemberBase Instantiate(SqlDataReader reader)
        {
            return new ServicesConstructorArg(Context, reader);
        }


        /// <summary>
        /// The existing ID goes in as an input so the update procedure can find the row.
        /// </summary>
        protected override void Update_AddParameters(
            ServicesMetaMemberBase metaBase, SqlCommand command)
        {
            var arg = (ServicesConstructorArg)metaBase;

            SqlParamHelper.SetInt(
                command,
                arg.ServicesConstructorArg_ID,
                "@ServicesConstructorArg_ID",
                System.Data.SqlDbType.Int);

            CreateUpdate_AddCommonParameters(arg, command);
        }

        private static void CreateUpdate_AddCommonParameters(
            ServicesConstructorArg arg, SqlCommand command)
        {
            // The parent ID is sent on update as well as create, so changing
            // ServicesServerServices_ID on a saved argument and saving moves it to that parent in
            // the database.
            SqlParamHelper.SetInt(
                command,
                arg.ServicesServerServices_ID,
                "@ServicesServerServices_ID",
                System.Data.SqlDbType.Int);

            SqlParamHelper.SetString(
                command,
                arg.DbTypeString,
                "@DbType",
                System.Data.SqlDbType.NVarChar);

            SqlParamHelper.SetString(
                command,
                arg.ValueString,
                "@Value",
                System.Data.SqlDbType.NVarChar);

            SqlParamHelper.SetString(
                command,
                arg.Description,
                "@Description",
                System.Data.SqlDbType.NVarChar);
        }
        #endregion

        #region READ

        /// <summary>
        /// Uses the context argument for the new members rather than this manager's Context. Rows
        /// are appended without clearing the list, so a second call for the same parent adds
        /// duplicates.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public void LoadAllForParent(
            IServicesMetaContext context,
            int serverServicesID,
            DataTable constructorArgsTable)
        {
            // For serverServicesID 12 the filter is "ServicesServerServices_ID = 12";
            // DataTable.Select returns only the rows that match it.
            var filter =
                "ServicesServerServices_ID = " +
                serverServicesID.ToString();


            foreach (var row in constructorArgsTable.Select(filter))
            {
                var arg = new ServicesConstructorArg(context, row);

                arg.Manager = this;
                _members.Add(arg);
            }
        }

        public ServicesConstructorArg Get(int primaryKey)
        {
            return (ServicesConstructorArg)Load(primaryKey);
        }

        protected override string Load_StoredProcedureName
        {
            get { return "ID_ServicesConstructorArgRead"; }
        }

        protected override void Load_AddParameters(SqlCommand command, int primaryKey)
        {
            SqlParamHelper.SetInt(
                command,
                primaryKey,
                "@ServicesConstructorArg_ID",
                System.Data.SqlDbType.Int);
        }
        #endregion

        #region DELETE

        /// <summary>
        /// The list entry is removed only after the base delete returns, so a failed delete leaves
        /// it in place.
        /// </summary>
        public void Delete(ServicesConstructorArg arg)
        {
            base.Delete(arg);
            _members.Remove(arg);
        }

        public void DeleteAll()
        {
            // Runs from the last index down because each Delete removes that member from the list;
            // going upward would skip entries as later ones shift down. With three members it
            // deletes indexes 2, 1, 0. If one delete throws, the loop stops and the lower-index
            // members remain.
            for (int i = MemberCount - 1; i > -1; --i)
            {
                this.Delete(_members[i]);
            }
        }

        protected override string Delete_StoredProcedureName
        {
            get { return "ID_ServicesConstructorArgDelete"; }
        }

        protected override void Delete_AddParameters(
            ServicesMetaMemberBase services, SqlCommand command)
        {
            SqlParamHelper.SetInt(
                command,
                services.PrimaryKey,
                "@ServicesConstructorArg_ID",
                System.Data.SqlDbType.Int);
        }
        #endregion

        #endregion

        #region Querying

        public int MemberCount
        {
            get { return _members.Count; }
        }
        #endregion

        #region IEnumerable implementation

        IEnumerator<ServicesConstructorArg> IEnumerable<ServicesConstructorArg>.GetEnumerator()
        {
            return _members.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return _members.GetEnumerator();
        }
        #endregion

        #region Argument helper funcitons

        /// <summary>
        /// 
        /// </summary>
        /// <returns>An array of Objects, of length MemberCount,
        /// containing the correctly-typed values of each of the arguments.</returns>
        public object[] GetObjectArgPackage()
        {
            // One slot per member, in list order, which is the order rows were loaded or members
            // created.
            object[] resultPackage = new object[MemberCount];

            for (int i = 0; i < MemberCount; ++i)
            {
                resultPackage[i] = ConvertArg(
                    _members[i].ValueString, _members[i].DbTypeString);
            }

            return resultPackage;
        }

        /// <summary>
        /// Example: dbType "int32" parses case-insensitively to TypeCode.Int32, and value "8080"
        /// becomes a boxed int 8080. Any failure, such as an unknown type name, a null dbType or a
        /// value that cannot be converted, is rethrown as ChangeTypeDataException carrying the
        /// original exception, the value and the type name.
        /// </summary>
        private static object ConvertArg(string value, string dbType)
        {
            try
            {
                var type = (System.TypeCode)Enum.Parse(
                    typeof(System.TypeCode), dbType, true);

                return System.Convert.ChangeType(value, type);
            }
            catch (Exception exc)
            {
                throw new TelmeVan.Data.ChangeTypeDataException(
                    exc,
                    "Failed to convert {0} to type {1}.",
                    value, dbType);
            }
        }

        #endregion

    }
}
