/*
 * Holds the SQL names for the services metadata tables, their columns, their per-record
 * create/read/update/delete stored procedures and those procedures' parameters, and builds the
 * classes that load and save that metadata. ServicesMetaProvider runs one stored procedure that
 * returns six result sets. It wraps them in ServicesMetaDataSetHelper, which picks each table by a
 * fixed index, and on first access builds a shared cache from them under a lock.
 * ServicesMetaManagerBase runs the per-record procedures, and subclasses supply the procedure
 * names and parameters. Records derived from ServicesMetaMemberBase point back to their manager
 * and treat a key of -1 as unsaved.
 */
using System;
using System.Collections.Generic;
using TelmeVan.Collections.Generic;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using System.Data.SqlClient;
using System.Data;

namespace TelmeVan.Services.Meta
{

    #region Meta
    /// <summary>
    /// Names for the channel type table and its procedures. Like the other holder classes here, it
    /// has only constants, and its private constructor keeps it from being instantiated.
    /// </summary>
    public class __ServicesChannelType
    {
        public const string TableName = "ServicesChannelType";
        public const string ServicesChannelTypeID_Column = "ServicesChannelType_ID";
        public const string Name_Column = "Name";
        public const string SPCreate = "ID_ServicesChannelTypeCreate";
        public const string SPRead = "ID_ServicesChannelTypeRead";
        public const string SPUpdate = "ID_ServicesChannelTypeUpdate";
        public const string SPDelete = "ID_ServicesChannelTypeDelete";
        public const string ServicesChannelTypeID_SPParam = "@ServicesChannelType_ID";
        public const SqlDbType ServicesChannelTypeID_SPParamType = SqlDbType.Int;
        public const string Name_SPParam = "@Name";
        public const SqlDbType Name_SPParamType = SqlDbType.NVarChar;

        private __ServicesChannelType()
        {
        }
    }
    /// <summary>
    /// Names for the service specification table. Its procedure constants are named CreateSP,
    /// ReadSP, UpdateSP and DeleteSP, while the other holder classes use the SPCreate form, so
    /// callers must use the name that belongs to this class.
    /// </summary>
    public class __ServicesSpec
    {
        public const string TableName = "ServicesSpec";
        public const string ServicesSpecID_Column = "ServicesSpec_ID";
        public const string Name_Column = "Name";
        public const string TypeName_Column = "TypeName";
        public const string AssemblyName_Column = "AssemblyName";
        public const string CreateSP = "ID_ServicesSpecCreate";
        public const string ReadSP = "ID_ServicesSpecRead";
        public const string UpdateSP = "ID_ServicesSpecUpdate";
        public const string DeleteSP = "ID_ServicesSpecDelete";
        public const string ServicesSpecID_SPParam = "@ServicesSpec_ID";
        public const SqlDbType ServicesSpecID_SPParamType = SqlDbType.Int;
        public const string Name_SPParam = "@Name";
        public const SqlDbType Name_SPParamType = SqlDbType.NVarChar;
        public const string TypeName_SPParam = "@TypeName";
        public const SqlDbType TypeName_SPParamType = SqlDbType.NVarChar;
        public const string AssemblyName_SPParam = "@AssemblyName";
        public const SqlDbType AssemblyName_SPParamType = SqlDbType.NVarChar;

        private __ServicesSpec()
        {
        }
    }
    /// <summary>
    /// Names for the server table, whose Host column is what ServicesMetaProvider looks servers up
    /// by.
    /// </summary>
    public class __ServicesServer
    {
        public const string TableName = "ServicesServer";
        public const string ServicesServerID_Column = "ServicesServer_ID";
        public const string Host_Column = "Host";
        public const string Description_Column = "Description";
        public const string SPCreate = "ID_ServicesServerCreate";
        public const string SPRead = "ID_ServicesServerRead";
        public const string SPUpdate = "ID_ServicesServerUpdate";
        public const string SPDelete = "ID_ServicesServerDelete";
        public const string ServicesServerID_SPParam = "@ServicesServer_ID";
        public const SqlDbType ServicesServerID_SPParamType = SqlDbType.Int;
        public const string Host_SPParam = "@Host";
        public const SqlDbType Host_SPParamType = SqlDbType.NVarChar;
        public const string Description_SPParam = "@Description";
        public const SqlDbType Description_SPParamType = SqlDbType.NVarChar;

        private __ServicesServer()
        {
        }
    }
    /// <summary>
    /// Names for a server's channel rows. Each row refers to a server through ServicesServer_ID and
    /// to a channel type through ServicesChannelType_ID. All the timeout, ping and reconnection
    /// settings are passed as Int parameters.
    /// </summary>
    public class __ServicesServerChannel
    {
        public const string TableName = "ServicesServerChannel";
        public const string ServicesServerChannelID_Column = "ServicesServerChannel_ID";
        public const string ServicesServerID_Column = "ServicesServer_ID";
        public const string ServicesChannelTypeID_Column = "ServicesChannelType_ID";
        public const string Name_Column = "Name";
        public const string Port_Column = "Port";
        public const string ConnectionTimeoutMillisec_Column = "ConnectionTimeout_millisec";
        public const string InvocationTimeoutMillisec_Column = "InvocationTimeout_millisec";
        public const string ClosePersistentConnectionAfterInactivityMillisec_Column = "ClosePersistentConnectionAfterInactivity_millisec";
        public const string PersistentConnectionSendPingAfterInactivityMillisec_Column = "PersistentConnectionSendPingAfterInactivity_millisec";
        public const string ReconnectionTries_Column = "ReconnectionTries";
        public const string SleepBetweenReconnectionsMillisec_Column = "SleepBetweenReconnections_millisec";
        public const string MaxTimeSpanToReconnectMillisec_Column = "MaxTimeSpanToReconnect_millisec";
        public const string SPCreate = "ID_ServicesServerChannelCreate";
        public const string SPRead = "ID_ServicesServerChannelRead";
        public const string SPUpdate = "ID_ServicesServerChannelUpdate";
        public const string SPDelete = "ID_ServicesServerChannelDelete";
        public const string ServicesServerChannelID_SPParam = "@ServicesServerChannel_ID";
        public const SqlDbType ServicesServerChannelID_SPParamType = SqlDbType.Int;
        public const string ServicesServerID_SPParam = "@ServicesServer_ID";
        public const SqlDbType ServicesServerID_SPParamType = SqlDbType.Int;
        public const string ServicesChannelTypeID_SPParam = "@ServicesChannelType_ID";
        public const SqlDbType ServicesChannelTypeID_SPParamType = SqlDbType.Int;
        public const string Name_SPParam = "@Name";
        public const SqlDbType Name_SPParamType = SqlDbType.NVarChar;
        public const string Port_SPParam = "@Port";
        public const SqlDbType Port_SPParamType = SqlDbType.Int;
        public const string ConnectionTimeoutMillisec_SPParam = "@ConnectionTimeout_millisec";
        public const SqlDbType ConnectionTimeoutMillisec_SPParamType = SqlDbType.Int;
        public const string InvocationTimeoutMillisec_SPParam = "@InvocationTimeout_millisec";
        public const SqlDbType InvocationTimeoutMillisec_SPParamType = SqlDbType.Int;
        public const string ClosePersistentConnectionAfterInactivityMillisec_SPParam = "@ClosePersistentConnectionAfterInactivity_millisec";
        public const SqlDbType ClosePersistentConnectionAfterInactivityMillisec_SPParamType = SqlDbType.Int;
        public const string PersistentConnectionSendPingAfterInactivityMillisec_SPParam = "@PersistentConnectionSendPingAfterInactivity_millisec";
        public const SqlDbType PersistentConnectionSendPingAfterInactivityMillisec_SPParamType = SqlDbType.Int;
        public const string ReconnectionTries_SPParam = "@ReconnectionTries";
        public const SqlDbType ReconnectionTries_SPParamType = SqlDbType.Int;
        public const string SleepBetweenReconnectionsMillisec_SPParam = "@SleepBetweenReconnections_millisec";
        public const SqlDbType SleepBetweenReconnectionsMillisec_SPParamType = SqlDbType.Int;
        public const string MaxTimeSpanToReconnectMillisec_SPParam = "@MaxTimeSpanToReconnect_millisec";
        public const SqlDbType MaxTimeSpanToReconnectMillisec_SPParamType = SqlDbType.Int;

        private __ServicesServerChannel()
        {
        }
    }
    /// <summary>
    /// Names for the rows that assign a service specification to a server, with an Enabled flag.
    /// </summary>
    public class __ServicesServerServices
    {
        public const string TableName = "ServicesServerServices";
        public const string ServicesServerServicesID_Column = "ServicesServerServices_ID";
        public const string ServicesSpecID_Column = "ServicesSpec_ID";
        public const string ServicesServerID_Column = "ServicesServer_ID";
        public const string ConstructorArgList_Column = "ConstructorArgList";
        public const string Enabled_Column = "Enabled";
        public const string SPCreate = "ID_ServicesServerServicesCreate";
        public const string SPRead = "ID_ServicesServerServicesRead";
        public const string SPUpdate = "ID_ServicesServerServicesUpdate";
        public const string SPDelete = "ID_ServicesServerServicesDelete";
        public const string ServicesServerServicesID_SPParam = "@ServicesServerServices_ID";
        public const SqlDbType ServicesServerServicesID_SPParamType = SqlDbType.Int;
        public const string ServicesSpecID_SPParam = "@ServicesSpec_ID";
        public const SqlDbType ServicesSpecID_SPParamType = SqlDbType.Int;
        public const string ServicesServerID_SPParam = "@ServicesServer_ID";
        public const SqlDbType ServicesServerID_SPParamType = SqlDbType.Int;
        /// <summary>
        /// Enabled is sent as a SQL Bit, matching the IsEnabled test in CollectServicesUrls.
        /// </summary>
        public const string Enabled_SPParam = "@Enabled";
        public const SqlDbType Enabled_SPParamType = SqlDbType.Bit;

        private __ServicesServerServices()
        {
        }
    }
    /// <summary>
    /// Names for constructor argument rows, each tied to a ServicesServerServices row. DbType and
    /// Value are both stored and passed as NVarChar text.
    /// </summary>
    public class __ServicesConstructorArg
    {
        public const string TableName = "ServicesConstructorArg";
        public const string ServicesConstructorArgID_Column = "ServicesConstructorArg_ID";
        public const string ServicesServerServicesID_Column = "ServicesServerServices_ID";
        public const string DbType_Column = "DbType";
        public const string Value_Column = "Value";
        public const string Description_Column = "Description";
        public const string SPCreate = "ID_ServicesConstructorArgCreate";
        public const string SPRead = "ID_ServicesConstructorArgRead";
        public const string SPUpdate = "ID_ServicesConstructorArgUpdate";
        public const string SPDelete = "ID_ServicesConstructorArgDelete";
        public const string ServicesConstructorArgID_SPParam = "@ServicesConstructorArg_ID";
        public const SqlDbType ServicesConstructorArgID_SPParamType = SqlDbType.Int;
        public const string ServicesServerServicesID_SPParam = "@ServicesServerServices_ID";
        public const SqlDbType ServicesServerServicesID_SPParamType = SqlDbType.Int;
        public const string DbType_SPParam = "@DbType";
        public const SqlDbType DbType_SPParamType = SqlDbType.NVarChar;
        public const string Value_SPParam = "@Value";
        public const SqlDbType Value_SPParamType = SqlDbType.NVarChar;
        public const string Description_SPParam = "@Description";
        public const SqlDbType Description_SPParamType = SqlDbType.NVarChar;

        private __ServicesConstructorArg()
        {
        }
    }
    /// <summary>
    /// Result set order of the load-all procedure. DataSet.Fill adds one table per result set in
    /// the order the procedure returns them, so each index must match that order: index 3, for
    /// example, reads the fourth result set as server channels.
    /// </summary>
    public class __ServicesMeta_GetAll_StoredProcedure
    {
        public const string Name = "ID_ServicesMeta_GetAll";
        public const int ServicesChannelType_TableIndex = 0;
        public const int ServicesSpec_TableIndex = 1;
        public const int ServicesServer_TableIndex = 2;
        public const int ServicesServerChannel_TableIndex = 3;
        public const int ServicesServerServices_TableIndex = 4;
        public const int ServicesConstructorArgs_TableIndex = 5;

        private __ServicesMeta_GetAll_StoredProcedure()
        {
        }
    }
    /// <summary>
    /// Read-only view over the DataSet filled by GetAllData. Each table property maps to an index
    /// in __ServicesMeta_GetAll_StoredProcedure.
    /// </summary>
    public class ServicesMetaDataSetHelper
    {
        System.Data.DataSet _ds;
        public ServicesMetaDataSetHelper(System.Data.DataSet ds)
        {
            _ds = ds;
        }
        public System.Data.DataSet DataSource
        {
            get { return _ds; }
        }
        public System.Data.DataTable ChannelTypeTable
        {
            get { return GetTable(__ServicesMeta_GetAll_StoredProcedure.ServicesChannelType_TableIndex); }
        }
        public System.Data.DataTable ServicesSpecTable
        {
            get { return GetTable(__ServicesMeta_GetAll_StoredProcedure.ServicesSpec_TableIndex); }
        }
        public System.Data.DataTable ServerTable
        {
            get { return GetTable(__ServicesMeta_GetAll_StoredProcedure.ServicesServer_TableIndex); }
        }
        public System.Data.DataTable ServerChannelTable
        {
            get { return GetTable(__ServicesMeta_GetAll_StoredProcedure.ServicesServerChannel_TableIndex); }
        }
        public System.Data.DataTable ServerServicesTable
        {
            get { return GetTable(__ServicesMeta_GetAll_StoredProcedure.ServicesServerServices_TableIndex); }
        }
        public System.Data.DataTable ServicesConstructorArgTable
        {
            get { return GetTable(__ServicesMeta_GetAll_StoredProcedure.ServicesConstructorArgs_TableIndex); }
        }
        /// <summary>
        /// Returns null when there is no DataSet. An index past the number of filled tables makes
        /// the DataTableCollection indexer throw IndexOutOfRangeException instead of returning
        /// null.
        /// </summary>
        System.Data.DataTable GetTable(int tableIndex)
        {
            System.Data.DataTable table = null;

            if (DataSource != null)
                table = DataSource.Tables[tableIndex];

            return table;
        }
    }

    /// <summary>
    /// Base for the per-table managers. It drives each database operation the same way, and
    /// subclasses supply the procedure name, parameters and row-to-object mapping through the
    /// abstract members below.
    /// </summary>
    public abstract class ServicesMetaManagerBase : ServicesMetaBase
    {
        public ServicesMetaManagerBase(IServicesMetaContext metaContext)
            : base(metaContext)
        {
        }

        public override string Caption
        {
            // The caption is the runtime type's simple name with any occurrence of its namespace
            // text removed.
            get { return this.GetType().Name.Replace(this.GetType().Namespace, null); }
        }

        /// <summary>
        /// Subclasses return a new record of their own kind that has not been saved yet.
        /// </summary>
        public abstract ServicesMetaMemberBase CreateUnsavedBase();

        /// <summary>
        /// The unsaved key -1 decides the path. A record with key -1 goes through Create, which
        /// then writes the generated key back. Any other key goes through Update. Calling Save
        /// twice on a new record therefore inserts once and then updates.
        /// </summary>
        protected void Save(ServicesMetaMemberBase services)
        {
            if (services.HasBeenSaved)
            {
                Update(services);
            }
            else
            {
                Create(services);
            }
        }

        /// <summary>
        /// Each call opens and disposes its own connection. Parameters are added before the
        /// connection opens, and the output key is read only after ExecuteNonQuery. When the
        /// failure is swallowed, the record keeps its old key of -1.
        /// </summary>
        private void Create(ServicesMetaMemberBase services)
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(Context.DatabaseConnectionString))
                using (SqlCommand command = new SqlCommand(Create_StoredProcedureName, cnn))
                {
                    command.CommandType = CommandType.StoredProcedure;

                    Create_AddParameters(services, command);

                    cnn.Open();
                    command.ExecuteNonQuery();

                    // This must run after ExecuteNonQuery, because output parameter values are
                    // only filled in once the command has executed.
                    Create_SetPrimaryKey(services, command);
                }
            }
            catch (System.Exception ex)
            {
                var newEx = new CreateDataException("Failed to create database record for  " + this.GetType().ToString(), ex);
                // The global handler decides what happens next: true rethrows the wrapped
                // exception, false swallows it and Create returns normally.
                if (AppContext.One.ExHandler.Handle(newEx))
                    throw newEx;
            }
        }

        /// <summary>
        /// The output parameter is looked up by this name in the command's parameters. It must
        /// match a parameter that Create_AddParameters added, or the lookup throws, and that error
        /// is wrapped as a CreateDataException.
        /// </summary>
        protected abstract string Create_StoredProcedurePrimaryKeyName { get; }
        protected abstract string Create_StoredProcedureName { get; }
        protected abstract void Create_AddParameters(ServicesMetaMemberBase services, SqlCommand command);

        /// <summary>
        /// Hands the procedure's output value, converted by SqlParamHelper.GetInt, to the record
        /// through SetPrimaryKeyFromSave.
        /// </summary>
        void Create_SetPrimaryKey(ServicesMetaMemberBase metaBase, SqlCommand command)
        {
            SqlParameter param = command.Parameters[this.Create_StoredProcedurePrimaryKeyName];
            metaBase.SetPrimaryKeyFromSave(SqlParamHelper.GetInt(param.Value));
        }

        protected abstract string Update_StoredProcedureName { get; }
        protected abstract void Update_AddParameters(ServicesMetaMemberBase services, SqlCommand command);

        /// <summary>
        /// Same connection, command and error pattern as Create, but it leaves the record's key
        /// unchanged.
        /// </summary>
        private void Update(ServicesMetaMemberBase services)
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(Context.DatabaseConnectionString))
                using (SqlCommand command = new SqlCommand(Update_StoredProcedureName, cnn))
                {
                    command.CommandType = CommandType.StoredProcedure;

                    Update_AddParameters(services, command);

                    cnn.Open();
                    command.ExecuteNonQuery();
                }
            }
            catch (System.Exception ex)
            {
                var newEx = new UpdateDataException("Failed to update database record for " + this.GetType().ToString(), ex);
                // As in Create, a false result from the handler leaves the update silently undone.
                if (AppContext.One.ExHandler.Handle(newEx))
                    throw newEx;
            }
        }

        protected abstract string Load_StoredProcedureName { get; }

        /// <summary>
        /// Returns null either when the procedure yields no row or when a failure is swallowed by
        /// the handler. Only the first row is read, and any further rows are ignored.
        /// </summary>
        protected ServicesMetaMemberBase Load(int primaryKey)
        {
            ServicesMetaMemberBase member = null;

            try
            {
                using (SqlConnection cnn = new SqlConnection(Context.DatabaseConnectionString))
                using (SqlCommand command = new SqlCommand(Load_StoredProcedureName, cnn))
                {
                    command.CommandType = CommandType.StoredProcedure;

                    Load_AddParameters(command, primaryKey);

                    cnn.Open();
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            member = Instantiate(reader);
                            // Without this back-reference, Save and Delete on the loaded record
                            // would throw ServicesMetaNullManagerException through AssertManager.
                            member.Manager = this;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                var newEx = new ReadDataException("Failed to load database record for " + this.GetType().ToString(), ex);
                if (AppContext.One.ExHandler.Handle(newEx))
                    throw newEx;
            }

            return member;
        }

        /// <summary>
        /// Subclasses add the key parameter that Load_StoredProcedureName expects.
        /// </summary>
        protected abstract void Load_AddParameters(SqlCommand command, int primaryKey);

        protected abstract ServicesMetaMemberBase Instantiate(SqlDataReader reader);

        protected abstract string Delete_StoredProcedureName { get; }

        /// <summary>
        /// After a delete, the record's key is not reset, so HasBeenSaved stays true for the
        /// in-memory object.
        /// </summary>
        protected virtual void Delete(ServicesMetaMemberBase services)
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(Context.DatabaseConnectionString))
                using (SqlCommand command = new SqlCommand(Delete_StoredProcedureName, cnn))
                {
                    command.CommandType = CommandType.StoredProcedure;

                    Delete_AddParameters(services, command);

                    cnn.Open();
                    command.ExecuteNonQuery();
                }
            }
            catch (System.Exception ex)
            {
                var newEx = new DeleteDataException("Failed to delete database record for " + this, this.GetType().ToString(), ex);
                if (AppContext.One.ExHandler.Handle(newEx))
                    throw newEx;
            }
        }

        protected abstract void Delete_AddParameters(ServicesMetaMemberBase services, SqlCommand command);
    }

    /// <summary>
    /// Base for a single metadata record that is loaded from a SqlDataReader or a DataRow and saved
    /// through its Manager.
    /// </summary>
    public abstract class ServicesMetaMemberBase : ServicesMetaBase
    {
        /// <summary>
        /// Both wrappers are created once and reused by every SetState call on this record. Manager
        /// stays null until a manager or caller assigns it.
        /// </summary>
        public ServicesMetaMemberBase(IServicesMetaContext context)
            : base(context)
        {
            _readerWrapper = new SqlDataReaderWrapper();
            _rowWrapper = new DataRowWrapper();
            this.Manager = null;
        }

        public ServicesMetaManagerBase Manager { get; set; }

        /// <summary>
        /// Guard used before Save and Delete, because those calls go through Manager.
        /// </summary>
        protected void AssertManager()
        {
            if(Manager == null)
            {
                throw new ServicesMetaNullManagerException();
            }
        }

        /// <summary>
        /// Subclasses return -1 for a record that has not been stored yet. HasBeenSaved and the
        /// manager's Save depend on this value.
        /// </summary>
        public abstract int PrimaryKey { get; }
        public abstract void Save();
        public abstract void Delete();
        public abstract void SetPrimaryKeyFromSave(int key);

        TelmeVan.Data.SqlClient.SqlDataReaderWrapper _readerWrapper;
        protected TelmeVan.Data.SqlClient.SqlDataReaderWrapper ReaderWrapper
        {
            get { return _readerWrapper; }
        }

        TelmeVan.Data.DataRowWrapper _rowWrapper;
        protected TelmeVan.Data.DataRowWrapper RowWrapper
        {
            get { return _rowWrapper; }
        }

        /// <summary>
        /// Only the value -1 counts as unsaved, so a key of 0 is treated as already saved.
        /// </summary>
        public bool HasBeenSaved
        {
            get
            {
                return this.PrimaryKey != -1;
            }
        }

        /// <summary>
        /// The reader must already be on a row, which Load ensures by calling reader.Read first.
        /// The shared wrapper keeps pointing at the last source it was given.
        /// </summary>
        protected void SetState(SqlDataReader reader)
        {
            ReaderWrapper.DataSource = reader;
            SetState((IIndexibleValue_get<String, Object>)ReaderWrapper);
        }

        protected void SetState(DataRow row)
        {
            RowWrapper.DataSource = row;
            SetState((IIndexibleValue_get<String, Object>)RowWrapper);
        }

        /// <summary>
        /// A subclass reads its columns by name through this one provider, so the same code serves
        /// both reader-based and row-based loading.
        /// </summary>
        protected abstract void SetState(IIndexibleValue_get<String, Object> recordProvider);

        [System.ComponentModel.Localizable(false)]
        public override string Caption
        {
            // Formats the full type name followed by the key in parentheses, so an unsaved record
            // ends in "(-1)".
            get { return string.Format("{0}({1})", this.GetType(), this.PrimaryKey); }
        }
    }

    /// <summary>
    /// Gives read access to the services metadata for remoting. It builds every lookup from a
    /// single cached load of all the metadata tables.
    /// </summary>
    public class ServicesMetaProvider : TelmeVan.Runtime.Remoting.IRemotingMetaProvider
    {
        IServicesMetaContext _metaContext;

        /// <summary>
        /// The constructor takes the concrete ServicesMetaContext but keeps it as the interface.
        /// The cache is left null, so no database access happens until it is first used.
        /// </summary>
        public ServicesMetaProvider(ServicesMetaContext context)
        {
            _metaContext = context;
            _cache = null;
            _cacheLock = new object();
        }

        public IServicesMetaContext MetaContext
        {
            get { return _metaContext; }
        }

        /// <summary>
        /// Every public accessor goes through Cache, so the first call to any of them triggers the
        /// full database load.
        /// </summary>
        public ServicesMetaManagerSet ManagerSet
        {
            get { return Cache.ManagerSet; }
        }

        public ServicesServerManager ServerManager
        {
            get { return Cache.ServerManager; }
        }

        public ServicesChannelTypeManager ChannelTypeManager
        {
            get { return Cache.ChannelTypeManager; }
        }

        public ServicesSpecManager ServicesSpecManager
        {
            get { return this.Cache.ServicesSpecManager; }
        }

        public ServicesMetaDataSetHelper DataSource
        {
            get { return this.Cache.DataSource; }
        }

        object _cacheLock;
        /// <summary>
        /// The field is volatile so that the unlocked null check in Cache sees a fully built cache.
        /// </summary>
        volatile ServicesMetaCache _cache;
        /// <summary>
        /// Double-checked locking. The cache is built and loaded in a local variable and assigned
        /// only after LoadAll finishes, so other threads never see a half-filled cache. If
        /// GetAllData throws, the field stays null and the next access tries again.
        /// </summary>
        ServicesMetaCache Cache
        {
            get
            {
                if (_cache == null)
                {
                    lock (_cacheLock)
                    {
                        if (_cache == null)
                        {
                            var cache = new ServicesMetaCache(_metaContext);
                            cache.LoadAll(this.GetAllData());
                            _cache = cache;
                        }
                    }
                }
                return _cache;
            }
        }

        /// <summary>
        /// Collects URLs across all servers through the cached server manager.
        /// </summary>
        public List<ServicesUrl> GetServicesUrl(string servicesName)
        {
            return Cache.ServerManager.GetServicesUrl(servicesName);
        }

        /// <summary>
        /// Limits the search to one host and throws if that host is unknown. A known host with no
        /// enabled match returns an empty list.
        /// </summary>
        public List<ServicesUrl> GetServicesUrl(string servicesName, string host)
        {
            var serverSet = Cache.ServerManager.GetServicesServer(host);
            if (serverSet == null)
                throw new HostNotFoundServicesMetaException(host);

            List<ServicesUrl> list = new List<ServicesUrl>();
            serverSet.CollectServicesUrls(list, servicesName);
            return list;
        }

        /// <summary>
        /// Looks the server up by the given reference, throws if it is not found, and passes
        /// setPort and the channel name prefix through to the server's channel manager.
        /// </summary>
        public List<TelmeVan.Runtime.Remoting.RemotingChannelProperties> GetRemotingChannelProperties(string hostChannelReference, bool setPort, string channelNamePrefix)
        {
            var serverSet = Cache.ServerManager.GetServicesServer(hostChannelReference);
            if (serverSet == null)
                throw new HostNotFoundServicesMetaException("Services host {0} could not be found.", hostChannelReference);
            return serverSet.GetRemotingChannelProperties(setPort, channelNamePrefix);
        }

        /// <summary>
        /// Fills one DataSet with all six result sets in a single round trip. Unlike the manager
        /// methods, a failure here is always wrapped and thrown, without asking the global handler.
        /// </summary>
        public ServicesMetaDataSetHelper GetAllData()
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(_metaContext.DatabaseConnectionString))
                using (SqlCommand command = new SqlCommand(__ServicesMeta_GetAll_StoredProcedure.Name, cnn))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    SqlDataAdapter adapter = new SqlDataAdapter(command);

                    DataSet dataSet = new DataSet();
                    cnn.Open();

                    adapter.Fill(dataSet);
                    // The return happens inside the using blocks. The connection is disposed
                    // afterwards, and the filled DataSet stays usable without it.
                    return new ServicesMetaDataSetHelper(dataSet);
                }
            }
            catch (Exception ex)
            {
                throw new ReadDataException("Failed to load Services Meta data", ex);
            }
        }

        /// <summary>
        /// The next access through Cache reloads everything from the database. Managers and records
        /// that callers already obtained keep pointing at the old cache's objects.
        /// </summary>
        public void ClearCache()
        {
            lock (_cacheLock)
            {
                _cache = null;
            }
        }
    }

    /// <summary>
    /// A server record that owns a channel manager and a services manager, both with this server
    /// set as their parent.
    /// </summary>
    public class ServicesServer : ServicesUnparentedMetaMemberBase
    {
        public ServicesServer(IServicesMetaContext context, int servicesServer_ID, string host, string description)
            : base(context)
        {
            _servicesServer_ID = servicesServer_ID;
            _host = host;
            _description = description;

            _channelManager = new ServicesServerChannelManager(context);
            _channelManager.Parent = this;

            _servicesManager = new ServicesServerServicesManager(context);
            _servicesManager.Parent = this;
        }

        /// <summary>
        /// Creates an unsaved server: key -1, with no host and no description, so Save will run the
        /// create procedure.
        /// </summary>
        public ServicesServer(IServicesMetaContext context)
            : this(context, -1, null, null)
        {
        }

        /// <summary>
        /// Takes its state from the reader's current row. Unlike the DataRow constructor, it does
        /// not call LoadAllForParent, so its child managers are not filled from data here.
        /// </summary>
        public ServicesServer(IServicesMetaContext context, SqlDataReader reader)
            : base(context)
        {
            this.SetState(reader);

            _channelManager = new ServicesServerChannelManager(context);
            _channelManager.Parent = this;

            _servicesManager = new ServicesServerServicesManager(context);
            _servicesManager.Parent = this;
        }

        public ServicesServer(IServicesMetaContext context, DataRow row, System.Data.DataTable serverServicesTable,
            ServicesSpecManager servicesSpecManager, System.Data.DataTable serverChannelTable,
            ServicesChannelTypeManager channelTypeManager, System.Data.DataTable constructorArgTable)
            : base(context)
        {
            // SetState must run first, because the child managers below filter their rows by
            // this.PrimaryKey.
            this.SetState(row);

            _channelManager = new ServicesServerChannelManager(context);
            _channelManager.Parent = this;
            // Fills the channels from serverChannelTable for this server's key, resolving each
            // channel's type through channelTypeManager.
            _channelManager.LoadAllForParent(this.PrimaryKey, serverChannelTable, channelTypeManager);

            _servicesManager = new ServicesServerServicesManager(context);
            _servicesManager.Parent = this;
            // Fills the services from serverServicesTable, using the spec manager and the
            // constructor argument table passed in.
            _servicesManager.LoadAllForParent(this.PrimaryKey, serverServicesTable, servicesSpecManager, constructorArgTable);
        }

        /// <summary>
        /// Hides the base property with the concrete manager type. The getter throws
        /// InvalidCastException if the base Manager holds a different manager type.
        /// </summary>
        new public ServicesServerManager Manager
        {
            get { return (ServicesServerManager)base.Manager; }
            set { base.Manager = value; }
        }

        public int ServicesServer_ID
        {
            get { return _servicesServer_ID; }
        }

        public string Host
        {
            get { return _host; }
            set { _host = value; }
        }

        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        public ServicesServerChannelManager ChannelManager
        {
            get { return _channelManager; }
        }

        public ServicesServerServicesManager ServicesManager
        {
            get { return _servicesManager; }
        }

        public override string Caption
        {
            get
            {
                return string.Format("Server: ID={0} {1} {2}", this.PrimaryKey, this.Host, this.Description);
            }
        }

        /// <summary>
        /// Throws ServicesMetaNullManagerException if no manager is set. Otherwise the manager
        /// chooses between create and update based on the key.
        /// </summary>
        public override void Save()
        {
            AssertManager();
            Manager.Save(this);
        }

        public override void Delete()
        {
            AssertManager();
            Manager.Delete(this);
        }

        /// <summary>
        /// Delegates to the services child manager.
        /// </summary>
        public void DeleteAllServices()
        {
            _servicesManager.DeleteAll();
        }

        public void DeleteAllChannels()
        {
            _channelManager.DeleteAll();
        }

        public override int PrimaryKey
        {
            get { return this.ServicesServer_ID; }
        }

        /// <summary>
        /// Called by the manager after the create procedure returns the generated key, so
        /// HasBeenSaved becomes true.
        /// </summary>
        public override void SetPrimaryKeyFromSave(int key)
        {
            _servicesServer_ID = key;
        }

        protected override void SetState(IIndexibleValue_get<string, object> provider)
        {
            _servicesServer_ID = SqlParamHelper.GetInt(provider[__ServicesServer.ServicesServerID_Column]);
            // Each server loaded from a reader or row takes its host from its own Host column.
            _host = SqlParamHelper.GetString(provider[__ServicesServer.Host_Column]);
            _description = SqlParamHelper.GetString(provider[__ServicesServer.Description_Column]);
        }

        /// <summary>
        /// For each enabled service whose spec name equals servicesName (an ordinal, case-sensitive
        /// match), this adds one URL per channel of this server. With two channels and one match,
        /// it adds two URLs. Two matching service entries would add each channel's URL twice.
        /// Results are appended to the caller's list, not a new one.
        /// </summary>
        public void CollectServicesUrls(List<ServicesUrl> list, string servicesName)
        {
            foreach (ServicesServerServices servicesInst in this.ServicesManager)
            {
                if (servicesInst.IsEnabled && servicesInst.ServicesSpec.Name == servicesName)
                {
                    foreach (ServicesServerChannel channel in this.ChannelManager)
                    {
                        list.Add(new ServicesUrl(
                            channel.ChannelType.Name,
                            this.Host,
                            channel.Port,
                            servicesName
                                ));
                    }
                }
            }
        }

        /// <summary>
        /// Channel properties come from this server's channels only.
        /// </summary>
        public List<TelmeVan.Runtime.Remoting.RemotingChannelProperties> GetRemotingChannelProperties(bool setPort, string channelNamePrefix)
        {
            return this.ChannelManager.GetRemotingChannelProperties(setPort, channelNamePrefix);
        }

        /// <summary>
        /// Fields behind the properties, filled by the constructors and by SetState.
        /// </summary>
        int _servicesServer_ID;
        string _host;
        string _description;
        ServicesServerServicesManager _servicesManager;
        ServicesServerChannelManager _channelManager;
    }
    #endregion
}
