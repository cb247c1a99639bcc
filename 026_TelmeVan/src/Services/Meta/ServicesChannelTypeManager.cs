/*
 * Keeps an in-memory list of channel types and supplies the stored procedure names and SQL
 * parameters its base class needs for create, read, update and delete. Members enter the list two
 * ways: CreateUnsaved adds a new object with ID -1, and LoadAll adds one object per DataTable row;
 * both set each member's Manager to this instance. Delete removes a member from the list after the
 * base delete, while Get loads by key through the base Load and, since the list is private, that
 * result is never added to it. GetLoadedChannelType, MemberCount and enumeration see only the
 * list.
 */
using System.Collections.Generic;
using System.Data.SqlClient;
using TelmeVan.Collections.Generic;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Services.Meta
{
    /// <summary>
    /// A manager of ServicesChannelType objects.
    /// </summary>
    public class ServicesChannelTypeManager : ServicesUnparentedMetaManagerBase, IEnumerable<ServicesChannelType>, System.Collections.IEnumerable
    {
        #region Loaded members cache

        /// <summary>
        /// The loaded members cache, a list of all the channel types 
        /// which have been loaded.
        /// </summary>
        private IList<ServicesChannelType> _members;

        #endregion

        #region Ctors

        public ServicesChannelTypeManager(IServicesMetaContext metaContext)
            : base(metaContext)
        {
            // Starts empty; nothing is loaded until LoadAll or CreateUnsaved is called.
            _members = new List<ServicesChannelType>();
        }
        #endregion

        #region Methods

        /// <summary>
        /// The new member joins the list before it is saved, so MemberCount counts it and
        /// GetLoadedChannelType(-1) can return it while its ID is still -1.
        /// </summary>
        public ServicesChannelType CreateUnsaved()
        {
            var channelType = new ServicesChannelType(Context);

            channelType.Manager = this;
            _members.Add(channelType);

            return channelType;
        }

        /// <summary>
        /// Lets callers holding only the base manager type create a typed member.
        /// </summary>
        public override ServicesMetaMemberBase CreateUnsavedBase()
        {
            return CreateUnsaved();
        }

        /// <summary>
        /// Typed entry point used by ServicesChannelType.Save; the work happens in the base Save.
        /// </summary>
        public void Save(ServicesChannelType type)
        {
            base.Save(type);
        } 
        #endregion

        #region C-R-U-D

        #region CREATE

        protected override string Create_StoredProcedureName
        {
            get { return "ID_ServicesChannelTypeCreate"; }
        }

        protected override string Create_StoredProcedurePrimaryKeyName
        {
            get { return "@ServicesChannelType_ID"; }
        }

        protected override void Create_AddParameters(
            ServicesMetaMemberBase metaBase, SqlCommand command)
        {
            var channelType = (ServicesChannelType)metaBase;

            { // Set primary key
                var param = new SqlParameter(
                    Create_StoredProcedurePrimaryKeyName,
                    System.Data.SqlDbType.Int);

                // Without Output direction the key written by the procedure could not be read from
                // the command afterwards.
                param.Direction = System.Data.ParameterDirection.Output;

                command.Parameters.Add(param);
            }

            CreateUpdate_AddCommonParameters(channelType, command);
        }

        #endregion

        #region UPDATE

        protected override string Update_StoredProcedureName
        {
            get { return "ID_ServicesChannelTypeUpdate"; }
        }

        protected override ServicesMetaMemberBase Instantiate(System.Data.SqlClient.SqlDataReader reader)
        {
            return new ServicesChannelType(Context, reader);
        }

        protected override void Update_AddParameters(
            ServicesMetaMemberBase metaBase, SqlCommand command)
        {
            var channelType = (ServicesChannelType)metaBase;

            SqlParamHelper.SetInt(
                command,
                channelType.ServicesChannelType_ID,
                "@ServicesChannelType_ID",
                System.Data.SqlDbType.Int);

            CreateUpdate_AddCommonParameters(channelType, command);
        }

        private static void CreateUpdate_AddCommonParameters(
            ServicesChannelType channelType, SqlCommand command)
        {
            SqlParamHelper.SetString(command,
                channelType.Name,
                "@Name",
                System.Data.SqlDbType.NVarChar);
        }
        #endregion

        #region READ

        /// <summary>
        /// Appends one member per row without clearing the list, so loading the same table twice on
        /// one manager yields two objects per row. ServicesMetaCache.LoadAll avoids this by
        /// building new managers first.
        /// </summary>
        public void LoadAll(System.Data.DataTable table)
        {
            foreach (System.Data.DataRow row in table.Rows)
            {
                var channelType = new ServicesChannelType(Context, row);

                channelType.Manager = this;
                _members.Add(channelType);
            }
        }

        /// <summary>
        /// Reads through the stored procedure named below; the cast assumes Instantiate produced a
        /// ServicesChannelType.
        /// </summary>
        public ServicesChannelType Get(int primaryKey)
        {
            return (ServicesChannelType)Load(primaryKey);
        }

        protected override string Load_StoredProcedureName
        {
            get { return "ID_ServicesChannelTypeRead"; }
        }

        protected override void Load_AddParameters(SqlCommand command, int primaryKey)
        {
            SqlParamHelper.SetInt(
                command,
                primaryKey,
                "@ServicesChannelType_ID",
                System.Data.SqlDbType.Int);
        }
        #endregion

        #region DELETE

        /// <summary>
        /// The list entry is removed only after the base delete returns; if that throws, the member
        /// stays in the list.
        /// </summary>
        public void Delete(ServicesChannelType channelType)
        {
            base.Delete(channelType);
            _members.Remove(channelType);
        }

        protected override string Delete_StoredProcedureName
        {
            get { return "ID_ServicesChannelTypeDelete"; }
        }

        /// <summary>
        /// Uses PrimaryKey from the base type, so any member passed in supplies its own key.
        /// </summary>
        protected override void Delete_AddParameters(
            ServicesMetaMemberBase services, SqlCommand command)
        {
            SqlParamHelper.SetInt(
                command,
                services.PrimaryKey,
                "@ServicesChannelType_ID",
                System.Data.SqlDbType.Int);
        }
        #endregion

        #endregion

        #region Querying

        public int MemberCount
        {
            get { return _members.Count; }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="primaryKey"></param>
        /// <returns>null if not found, otherwise the matching type.</returns>
        public ServicesChannelType GetLoadedChannelType(int primaryKey)
        {
            // Linear scan returning the first match; unsaved members all share key -1, so only the
            // earliest of them can be found this way.
            foreach (var member in _members)
            {
                if (member.PrimaryKey == primaryKey)
                {
                    return member;
                }
            }

            return null;
        }
        #endregion

        #region IEnumerable implementation

        /// <summary>
        /// Returns the list's own enumerator, so calling Delete or CreateUnsaved while enumerating
        /// changes the list and makes the enumerator throw InvalidOperationException.
        /// </summary>
        IEnumerator<ServicesChannelType> IEnumerable<ServicesChannelType>.GetEnumerator()
        {
            return _members.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return _members.GetEnumerator();
        }
        #endregion
    }
}
