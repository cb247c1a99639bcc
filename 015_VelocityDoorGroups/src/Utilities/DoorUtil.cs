/*
 * Shared helper for the door-group classes. It builds SQL Server connections from the server's
 * address and the chosen login mode, and keeps a small cache of ISQLConnect wrappers guarded by
 * lock(_Connections). A timer closes cached connections that have sat idle. Helper methods borrow
 * a connection with GetConnection and always hand it back with ReleaseConnection in finally. They
 * run component locks, transaction-queue inserts and deletes, operator-log writes, function-group
 * extension packing, and permission lookups. InitConnectionPool is what starts the idle timer, but
 * GetConnection also works on an empty cache by opening a new connection.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using VelocityAdapter;

namespace VelocityDoorGroups.Utilities
{
    /// <summary>
    /// DoorUtil class utility functions for Feature DoorGrouping
    /// This class is aggregated by many other classes in the Feature
    /// </summary>
    internal class DoorUtil
    {
        #region Private Member Variables

        /// <summary>
        /// member that holds the VelocityServer object
        /// </summary>
        private VelocityServer _VelServer;

        /// <summary>
        /// member that holds the VelocityDGAdapter object
        /// </summary>
        private VelocityDGAdapter _DoorGroupAdapter;

        /// <summary>
        /// member that holds the Application Role string
        /// </summary>
        private string _ApplicationRole = "";
        /// <summary>
        /// When true, every new connection runs SP_SetAppRole right after it opens. In
        /// integrated-security mode it also adds Pooling=False to the connection string.
        /// </summary>
        private bool _UseApplicationRole = true;
        /// <summary>
        /// When true, connections use a SQL login (_userName/_passWord) with MARS on and pooling
        /// off, instead of Windows integrated security.
        /// </summary>
        private bool _mixedMode;
        /// <summary>
        /// If non-empty, this replaces Environment.UserName as the operator name sent with locks
        /// and operator-log rows.
        /// </summary>
        public string _winName = string.Empty;
        /// <summary>
        /// If non-empty, this replaces Environment.MachineName as the workstation name in locks,
        /// transactions and operator-log lookups.
        /// </summary>
        public string _windowsHostName = string.Empty;
        /// <summary>
        /// Used only when _mixedMode is true, for the Uid and Pwd parts of the connection string.
        /// </summary>
        private string _userName = string.Empty;
        private string _passWord = string.Empty;

        // initial connections supported
        private const int INIT_CONNECTIONS = 1;
        /// <summary>
        /// The cache of borrowed and idle connections. Every read and write happens under lock on
        /// this list, because the idle timer runs on a thread-pool thread.
        /// </summary>
        private List<ISQLConnect> _Connections = new List<ISQLConnect>();
        /// <summary>
        /// The interval is 30000 ms, so the idle sweep runs about every 30 seconds once
        /// InitConnectionPool starts it.
        /// </summary>
        private System.Timers.Timer _IdleConnTimer = new System.Timers.Timer(30000);

        /// <summary>
        /// member that holds the DoorGroupComponent object
        /// </summary>
        private IComponent _DoorGroupComponent;

        /// <summary>
        /// member that holds the MasterDoorGroupComponent object
        /// </summary>
        private IComponent _MasterDoorGroupComponent;

        /// <summary>
        /// These three component fields stay null until InitOperatorPermissions fills them.
        /// _ReaderGroupComponent is filled only for the two versions that method checks.
        /// </summary>
        private IComponent _ReaderGroupComponent;

        #endregion

        #region constructors

        /// <summary>
        /// This overload always picks integrated security (mixed mode off) and leaves the login and
        /// name overrides empty, so host and operator names fall back to the Environment values.
        /// </summary>
        public DoorUtil(VelocityDGAdapter dgAdapter, VelocityServer velServer, string sAppRole, bool bUseAppRole)
        {
            _DoorGroupAdapter = dgAdapter;
            _VelServer = velServer;
            _ApplicationRole = sAppRole;
            _UseApplicationRole = bUseAppRole;
            _mixedMode = false;

        }

        /// <summary>
        /// Passing empty window user and host names keeps the Environment.UserName and
        /// Environment.MachineName fallbacks in place.
        /// </summary>
        public DoorUtil(VelocityDGAdapter dgAdapter, VelocityServer velServer, string sAppRole, bool bUseAppRole, bool mixedMode, string userName, string passWord, string windowUserName, string windowHostName)
        {
            _DoorGroupAdapter = dgAdapter;
            _VelServer = velServer;
            _ApplicationRole = sAppRole;
            _UseApplicationRole = bUseAppRole;
            _mixedMode = mixedMode;
            _userName = userName;
            _passWord = passWord;
            _windowsHostName = windowHostName;
            _winName = windowUserName;
        }
        #endregion

        #region public properties

        /// <summary>
        /// VelocityClient property
        /// </summary>
        public VelocityServer VelocityClient
        {
            get
            {
                return _VelServer;
            }
        }

        /// <summary>
        /// DoorGroupComponent property
        /// </summary>
        public IComponent DoorGroupComponent
        {
            get
            {
                return _DoorGroupComponent;
            }
        }

        /// <summary>
        /// MasterDoorGroupComponent property
        /// </summary>
        public IComponent MasterDoorGroupComponent
        {
            get
            {
                return _MasterDoorGroupComponent;
            }
        }

        public IComponent ReaderGroupComponent
        {
            get
            {
                return _ReaderGroupComponent;
            }
        }

        #endregion

        #region public methods

        /// <summary>
        /// GetSQLConnection method
        /// </summary>
        /// <returns></returns>
        public SqlConnection GetSQLConnection(out SqlCommand command)
        {
            // This opens a new connection that is not added to _Connections, so the caller owns it
            // and must close it. It also returns the command used for the app-role call; after
            // SetApplicationRole that command is Text type with no parameters.
            if (_VelServer.IsConnected)
            {
                string connStr = string.Empty;

                // In mixed mode no app-role pooling check is made; pooling is always off and MARS
                // is always on.
                if (_mixedMode)
                {
                    connStr = string.Format(
                        "Integrated Security=false;" +
                        "MultipleActiveResultSets=True;" +
                        "Persist Security Info=False;" +
                        "Server={0};initial catalog={1};" +
                        "Pooling=False;" +
                        "Uid={2};Pwd={3};",
                        _VelServer.SQLServer,
                        _VelServer.Database,
                        _userName,
                        _passWord);
                }
                else
                {
                    connStr = string.Format("Integrated Security=SSPI;Persist Security Info=False;Server={0};initial catalog={1};", _VelServer.SQLServer, _VelServer.Database);

                    if (_UseApplicationRole == true)
                    {
                        connStr += "Pooling=False;";
                    }
                }

                SqlConnection dbConn = new SqlConnection(connStr);

                // Open throws SqlException if the server or login fails. GetConnection passes that
                // on to its callers.
                dbConn.Open();

                command = dbConn.CreateCommand();

                // The role is set on the new connection before it is returned, so every statement
                // the caller runs afterwards executes under that role.
                if (_UseApplicationRole == true)
                {
                    SetApplicationRole(command);
                }

                return dbConn;
            }

            // This is reached only when _VelServer reports it is not connected; no SQL connection
            // is attempted in that case.
            throw new VelocityAdapter.Exceptions.VelocityAccessDeniedException("Not connected to Velocity.",
                10003);
        }

        /// <summary>
        /// Same rules as the overload above. The command used for the role setup is created here
        /// and then discarded.
        /// </summary>
        public SqlConnection GetSQLConnection()
        {
            if (_VelServer.IsConnected)
            {
                string connStr = string.Empty;

                if (_mixedMode)
                {
                    connStr = string.Format(
                        "Integrated Security=false;" +
                        "MultipleActiveResultSets=True;" +
                        "Persist Security Info=False;" +
                        "Server={0};initial catalog={1};" +
                        "Pooling=False;" +
                        "Uid={2};Pwd={3};",
                        _VelServer.SQLServer,
                        _VelServer.Database,
                        _userName,
                        _passWord);
                }
                else
                {
                    connStr = string.Format("Integrated Security=SSPI;Persist Security Info=False;Server={0};initial catalog={1};", _VelServer.SQLServer, _VelServer.Database);

                    if (_UseApplicationRole == true)
                    {
                        connStr += "Pooling=False;";
                    }
                }

                SqlConnection dbConn = new SqlConnection(connStr);

                dbConn.Open();

                SqlCommand command = dbConn.CreateCommand();

                if (_UseApplicationRole == true)
                {
                    SetApplicationRole(command);
                }

                return dbConn;
            }

            throw new VelocityAdapter.Exceptions.VelocityAccessDeniedException("Not connected to Velocity.",
                10003);
        }

        // connection cache methods
        public void InitConnectionPool()
        {
            // clean up the previously cached connections (if any exist)
            if (_Connections.Count > 0)
            {
                // This closes and clears any connections from an earlier call, so repeated calls
                // rebuild the cache rather than grow it.
                lock (_Connections)
                {
                    foreach (ISQLConnect sqlconn in _Connections)
                    {
                        try
                        {
                            // Errors from closing are swallowed so that one broken connection
                            // cannot stop the rest from being cleared.
                            if (sqlconn.Connection.State != System.Data.ConnectionState.Closed)
                                sqlconn.Connection.Close();
                            sqlconn.Used = false;
                        }
                        catch { }
                    }
                    _Connections.Clear();
                }
            }

            lock (_Connections)
            {
                // build the connection pool
                for (int i = 0; i < INIT_CONNECTIONS; i++)
                {
                    // A failed connection is logged, not thrown, so the cache can start empty.
                    // GetConnection will then open connections on demand.
                    try
                    {
                        SqlConnection sqlConnect = GetSQLConnection();
                        ISQLConnect connect = SqlSupport.GetSqlConnection(false, sqlConnect);
                        _Connections.Add(connect);
                    }
                    catch (Exception ex)
                    {
                        UtilityFunctions.LogError("Failed to initialize SQLConnect: {0}", ex.Message);
                    }
                }
            }

            // The Elapsed handler runs on a thread-pool thread, which is why every cache access
            // takes the same lock.
            _IdleConnTimer.Elapsed += new System.Timers.ElapsedEventHandler(_IdleConnTimer_Elapsed);
            _IdleConnTimer.Start();
        }

        /// <summary>
        /// This closes all cached connections, including ones still marked Used by a caller. It
        /// also stops the idle sweep.
        /// </summary>
        public void KillConnectionPool()
        {
            lock (_Connections)
            {
                foreach (ISQLConnect sqlconn in _Connections)
                {
                    try
                    {
                        if (sqlconn.Connection.State != System.Data.ConnectionState.Closed)
                            sqlconn.Connection.Close();
                        sqlconn.Used = false;
                    }
                    catch { }
                }
                _Connections.Clear();
            }
            // Removing a newly built delegate works because delegates compare equal when their
            // target and method match.
            _IdleConnTimer.Elapsed -= new System.Timers.ElapsedEventHandler(_IdleConnTimer_Elapsed);
            _IdleConnTimer.Stop();
        }

        /// <summary>
        /// Finds a connection in three stages, all under the lock. First it reuses an unused open
        /// connection. Next it reopens an unused closed one, logging and skipping any that fail to
        /// open. Last it opens a new connection and adds it to the cache. The result is marked
        /// Used, and the caller must pass it to ReleaseConnection. Opening a new connection happens
        /// while the lock is held, so other callers wait.
        /// </summary>
        public ISQLConnect GetConnection()
        {
            lock (_Connections)
            {
                foreach (ISQLConnect sqlconn in _Connections)
                {
                    // Stamping LastAccessed here and in ReleaseConnection is what the idle sweep
                    // measures against.
                    if (sqlconn.Used == false && sqlconn.Connection.State == System.Data.ConnectionState.Open)
                    {
                        sqlconn.Used = true;
                        sqlconn.LastAccessed = DateTime.Now;
                        return sqlconn;
                    }
                    else if (sqlconn.Used == false && sqlconn.Connection.State == System.Data.ConnectionState.Closed)
                    {
                        // An unused connection may be closed but still cached, for example after
                        // an error that left it closed. Reopening it avoids adding a duplicate
                        // entry.
                        try
                        {
                            sqlconn.Connection.Open();
                            sqlconn.Used = true;
                            sqlconn.LastAccessed = DateTime.Now;
                            return sqlconn;
                        }
                        catch (Exception ex)
                        {
                            UtilityFunctions.LogError("Failed to open SQLConnect session [{0}]: {1}", sqlconn.SessionID, ex.Message);
                        }
                    }
                }

                // have to create a new session
                try
                {
                    // This can throw VelocityAccessDeniedException when the server is
                    // disconnected. That exception is not caught here and reaches the caller
                    // directly.
                    SqlConnection sqlConnect = GetSQLConnection();
                    ISQLConnect connect = SqlSupport.GetSqlConnection(true, sqlConnect);
                    _Connections.Add(connect);
                    return connect;
                }
                catch (SqlException sqlx)
                {
                    throw sqlx;
                }
            }
        }

        /// <summary>
        /// This does not close the connection; it only marks it free and restarts its idle clock.
        /// Passing null does nothing. Releasing the same connection twice just stamps the time
        /// again.
        /// </summary>
        public void ReleaseConnection(ISQLConnect sqlConnect)
        {
            lock (_Connections)
            {
                if (sqlConnect != null)
                {
                    sqlConnect.Used = false;
                    sqlConnect.LastAccessed = DateTime.Now;
                }
            }
        }

        /// <summary>
        /// Sets the app role on the command's connection. It uses the fixed role name and
        /// _ApplicationRole as the password.
        /// </summary>
        public void SetApplicationRole(SqlCommand command)
        {
            command.CommandType = System.Data.CommandType.StoredProcedure;
            command.Parameters.AddWithValue("@RoleName", "Velocity Users");
            command.Parameters.AddWithValue("@Password", _ApplicationRole);
            command.CommandText = "SP_SetAppRole";
            command.ExecuteNonQuery();
            // Clearing the parameters and switching back to Text lets the same command be reused
            // for plain SQL. GetSQLConnection(out) relies on this.
            command.Parameters.Clear();
            command.CommandType = System.Data.CommandType.Text;
        }

        /// <summary>
        /// Closes and drops cached connections that are unused, open and idle for more than 30 s.
        /// Connections marked Used are never touched, however long they are held.
        /// </summary>
        private void _IdleConnTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            try
            {
                _IdleConnTimer.Stop();      // if one tick takes more than 30s, don't want another tick starting to trigger

                // clear any inactive connections
                lock (_Connections)
                {
                    List<ISQLConnect> remconnects = new List<ISQLConnect>();
                    foreach (ISQLConnect sqlconn in _Connections)
                    {
                        try
                        {
                            if (sqlconn.Used == false && sqlconn.Connection.State == System.Data.ConnectionState.Open)
                            {
                                // Example: a connection released 10 s before a tick is idle for 10
                                // s and survives. At the next tick, about 30 s later, it has been
                                // idle for about 40 s, 40 > 30, so it is closed. An idle
                                // connection can therefore last up to roughly 60 s.
                                TimeSpan ts = DateTime.Now.Subtract(sqlconn.LastAccessed);
                                if (ts.TotalSeconds > 30.0)
                                {
                                    sqlconn.Connection.Close();
                                    UtilityFunctions.LogInfo("SQLConnect session [{0}] idle connection closed.", sqlconn.SessionID);
                                    remconnects.Add(sqlconn);
                                }
                            }
                        }
                        catch { }
                    }

                    // clean up the remconnects list
                    foreach (ISQLConnect connect in remconnects)
                    {
                        // Removal waits until after the foreach, because removing items from a
                        // List while enumerating it throws InvalidOperationException.
                        _Connections.Remove(connect);
                    }
                }
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception in _IdleConnTimer_Elapsed: {0}", ex.Message);
            }
            finally
            {
                // Restarting in finally means the sweep keeps running even after an exception in
                // the handler.
                _IdleConnTimer.Start();
            }
        }

        /// <summary>
        /// LockComponent method
        /// </summary>
        /// <param name="iComponentId"></param>
        /// <param name="iRowId"></param>
        /// <returns></returns>
        public bool LockComponent(int iComponentId, int iRowId, string sRegionCode)
        {
            // Calls km_LockComponent with the component, row, region, and the operator and host
            // names. It returns true whenever the call completes; any failure is logged and
            // rethrown as a plain Exception carrying the original message.
            ISQLConnect sqlConnect = null;

            try
            {
                // The override fields take priority over the Environment values. An empty string
                // means "use the machine's own values".
                string sHost = _windowsHostName != string.Empty ? _windowsHostName : Environment.MachineName;
                sqlConnect = GetConnection();
                SqlCommand command = sqlConnect.Connection.CreateCommand();
                command.CommandText = "km_LockComponent";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@ComponentID", iComponentId);
                command.Parameters.AddWithValue("@RowID", iRowId);
                command.Parameters.AddWithValue("@OperatorName", (_winName != string.Empty ? _winName : Environment.UserName));
                command.Parameters.AddWithValue("@ComputerName", sHost);
                command.Parameters.AddWithValue("@CodeRegion", sRegionCode);
                command.ExecuteNonQuery();
                command.Parameters.Clear();
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in UtilityFunctions.LockComponent: {0}",
                        ex.Message);
                UtilityFunctions.LogError("UtilityFunctions.LockComponent Exception Stack Trace: {0}",
                    ex.StackTrace);
                UtilityFunctions.LogError("UtilityFunctions.LockComponent Exception Source: {0}",
                    ex.Source);

                throw new Exception("An Exception has occurred in LockComponent: " + ex.Message);
            }
            finally
            {
                if (sqlConnect != null)
                {
                    ReleaseConnection(sqlConnect);
                }
            }

            // The result never reports false. Callers can only tell failure from the exception.
            return true;
        }

        /// <summary>
        /// ReleaseComponent method
        /// </summary>
        /// <param name="iComponentId"></param>
        /// <param name="iRowId"></param>
        /// <returns></returns>
        public bool ReleaseComponent(int iComponentId, int iRowId, string sRegionCode)
        {
            // Calls km_UnLockComponent with the component, row, host and region. Unlike
            // LockComponent, it sends no operator name. It has the same return-true-or-throw rule.
            ISQLConnect sqlConnect = null;

            try
            {
                string sHost = _windowsHostName != string.Empty ? _windowsHostName : Environment.MachineName;
                sqlConnect = GetConnection();
                SqlCommand command = sqlConnect.Connection.CreateCommand();
                command.CommandText = "km_UnLockComponent";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@ComponentID", iComponentId);
                command.Parameters.AddWithValue("@RowID", iRowId);
                command.Parameters.AddWithValue("@WorkstationName", sHost);
                command.Parameters.AddWithValue("@CodeRegion", sRegionCode);
                command.ExecuteNonQuery();
                command.Parameters.Clear();
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in UtilityFunctions.ReleaseComponent: {0}",
                        ex.Message);
                UtilityFunctions.LogError("UtilityFunctions.ReleaseComponent Exception Stack Trace: {0}",
                    ex.StackTrace);
                UtilityFunctions.LogError("UtilityFunctions.ReleaseComponent Exception Source: {0}",
                    ex.Source);

                throw new Exception("An Exception has occurred in ReleaseComponent: " + ex.Message);
            }
            finally
            {
                if (sqlConnect != null)
                {
                    ReleaseConnection(sqlConnect);
                }
            }

            return true;
        }

        /// <summary>
        /// ComponentIsLocked method
        /// </summary>
        /// <param name="iComponentId"></param>
        /// <param name="iRowId"></param>
        /// <returns></returns>
        public bool ComponentIsLocked(int iComponentId, int iRowId, string sRegionCode)
        {
            // Returns true if any ComponentLocks row matches the component and row, and also the
            // region when one is given. A null region makes Trim throw, which surfaces as the
            // wrapped exception.
            ISQLConnect sqlConnect = null;
            bool bDataFound = false;

            try
            {
                // Get a connection to the database.
                sqlConnect = GetConnection();

                // Create a SqlCommand object and associate it with the connection.
                SqlCommand command = sqlConnect.Connection.CreateCommand();

                // Set up the command to be able to receive ComponentLocks information
                // matching the specified ComponentId and RowId.
                string sSQL = "";
                // An empty or whitespace region drops the region filter, so a lock in any region
                // counts as locked.
                if (sRegionCode.Trim().Equals(""))
                {
                    sSQL = "SELECT OperatorName, WorkstationName FROM ComponentLocks WHERE (ComponentID = " +
                       iComponentId.ToString() + ") AND (RowID = " + iRowId.ToString() + ")";
                }
                else
                {
                    sSQL = "SELECT OperatorName, WorkstationName FROM ComponentLocks WHERE (ComponentID = " +
                       iComponentId.ToString() + ") AND (RowID = " + iRowId.ToString() +
                       ") AND (CodeRegion=@CodeRegion)";
                    command.Parameters.AddWithValue("@CodeRegion", sRegionCode);
                }
                command.CommandText = sSQL;
                command.CommandType = System.Data.CommandType.Text;
                SqlDataReader Reader = command.ExecuteReader();
                // The parameters can be cleared once the reader is open, because the command has
                // already been executed with them.
                command.Parameters.Clear();

                // Check whether a lock exists for the matching criteria.
                bDataFound = Reader.HasRows;
                Reader.Close();
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in UtilityFunctions.ComponentIsLocked: {0}",
                        ex.Message);
                UtilityFunctions.LogError("UtilityFunctions.ComponentIsLocked Exception Stack Trace: {0}",
                    ex.StackTrace);
                UtilityFunctions.LogError("UtilityFunctions.ComponentIsLocked Exception Source: {0}",
                    ex.Source);

                throw new Exception("An Exception has occurred in ComponentIsLocked: " + ex.Message);
            }
            finally
            {
                // Release the connection.
                if (sqlConnect != null)
                {
                    ReleaseConnection(sqlConnect);
                }
            }

            return bDataFound;
        }

        /// <summary>
        /// EndTransactionBatch method
        /// </summary>
        /// <param name="oTransactions"></param>
        /// <returns></returns>
        public void EndTransactionBatch(List<int> oTransactions)
        {
            //EndTransactions in batches
            ISQLConnect sqlConnect = null;

            // Processes each transaction ID in list order. For each one, it deletes the
            // TransactionQueue row and then calls EndTransactionEx on the server. The first
            // failure stops the loop; IDs already handled stay deleted and ended. An empty list
            // only borrows and returns a connection.
            try
            {
                sqlConnect = GetConnection();
                SqlCommand command = sqlConnect.Connection.CreateCommand();

                for (int i = 0; i < oTransactions.Count; i++)
                {
                    command.CommandText = "DELETE FROM TransactionQueue WHERE TranID=" + oTransactions[i].ToString();
                    command.CommandType = System.Data.CommandType.Text;
                    command.ExecuteNonQuery();

                    _VelServer.EndTransactionEx(oTransactions[i], 99);
                }
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in DoorUtil.EndTransactionBatch: {0}",
                        ex.Message);
                UtilityFunctions.LogError("DoorUtil.EndTransactionBatch Exception Stack Trace: {0}",
                    ex.StackTrace);
                UtilityFunctions.LogError("DoorUtil.EndTransactionBatch Exception Source: {0}",
                    ex.Source);

                throw new Exception("Exception has occurred in EndTransactionBatch: " + ex.Message);
            }
            finally
            {
                if (sqlConnect != null)
                {
                    ReleaseConnection(sqlConnect);
                }
            }
        }

        /// <summary>
        /// InsertTransactionSet method
        /// </summary>
        /// <param name="iTranID"></param>
        /// <param name="iControllerId"></param>
        /// <param name="sAction"></param>
        /// <param name="iDeviceId"></param>
        public void InsertTransactionSet(int iTranID, int iControllerId, string sAction, int iDeviceId)
        {
            // Makes two calls on one command. First it reads the controller's port, X and DT
            // addresses. Then it inserts the queue row through km_InsertTran using those
            // addresses. If the controller has no row, the addresses are sent as empty strings.
            // sAction goes into @DeviceType.
            string sPortAddr = "";
            string sXAddr = "";
            string sDTAddr = "";

            ISQLConnect sqlConnect = null;

            try
            {
                sqlConnect = GetConnection();
                SqlCommand command = sqlConnect.Connection.CreateCommand();

                // Buffer required values.
                command.CommandText = "sp_FetchControllerInfo";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@ControllerID", iControllerId);
                SqlDataReader myReader = command.ExecuteReader();
                command.Parameters.Clear();

                // Only the first row is used; the break ignores any others.
                while (myReader.Read())
                {
                    sPortAddr = myReader["PortAddr"].ToString();
                    sXAddr = myReader["XAddr"].ToString();
                    sDTAddr = myReader["DTAddr"].ToString();
                    break;
                }
                // The reader must be closed before the command runs again on the same connection.
                // Without MARS, a connection allows only one open reader.
                myReader.Close();

                string sHost = _windowsHostName != string.Empty ? _windowsHostName : Environment.MachineName;

                // Set up the command to be able to call the km_InsertTran procedure.
                command.Parameters.AddWithValue("@TranID", iTranID);
                // The fetch parameters were cleared above, so this list holds only km_InsertTran's
                // parameters.
                command.Parameters.AddWithValue("@ControllerID", iControllerId);
                command.Parameters.AddWithValue("@DeviceType", sAction);
                command.Parameters.AddWithValue("@DeviceID", iDeviceId);
                command.Parameters.AddWithValue("@ComputerName", sHost);
                command.Parameters.AddWithValue("@UserID", _VelServer.OperatorID);
                command.Parameters.AddWithValue("@ServerName", _VelServer.ServerName);
                command.Parameters.AddWithValue("@PortAddr", sPortAddr);
                command.Parameters.AddWithValue("@XAddr", sXAddr);
                command.Parameters.AddWithValue("@DTAddr", sDTAddr);
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.CommandText = "km_InsertTran";

                // Insert a row into the TransactionQueue Table.
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                UtilityFunctions.LogInfo("InsertTransactionSet: Inserted transaction ({0}) for Controller ID [{1}]", sAction, iControllerId);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in DoorUtil.InsertTransactionSet: {0}",
                        ex.Message);
                UtilityFunctions.LogError("DoorUtil.InsertTransactionSet Exception Stack Trace: {0}",
                    ex.StackTrace);
                UtilityFunctions.LogError("DoorUtil.InsertTransactionSet Exception Source: {0}",
                    ex.Source);

                throw new Exception("Exception has occurred in InsertTransactionSet: " + ex.Message);
            }
            finally
            {
                if (sqlConnect != null)
                {
                    ReleaseConnection(sqlConnect);
                }
            }
        }

        /// <summary>
        /// DetailLogEvent method
        /// </summary>
        /// <param name="sActionTaken"></param>
        /// <param name="sObjectName"></param>
        /// <param name="iObjectId"></param>
        /// <param name="sObjectValue"></param>
        /// <param name="sReason"></param>
        public void DetailLogEvent(string sActionTaken, string sObjectName,
            int iObjectId, string sObjectValue, string sReason)
        {
            // Looks up the site of the workstation matching the host name, then inserts one
            // OperatorLog row. That row holds the site, operator, workstation IDs from _VelServer,
            // the local time, and the caller's action, object and reason.
            string siteId = "";
            string siteDescr = "";

            ISQLConnect sqlConnect = null;

            try
            {
                sqlConnect = GetConnection();
                SqlCommand command = sqlConnect.Connection.CreateCommand();

                string sHost = _windowsHostName != string.Empty ? _windowsHostName : Environment.MachineName;

                // Access Velocity Site information for the Site that this
                // workstation belongs to.
                string sSQL = "SELECT Sites.SiteID, Sites.SiteDescr, WorkstationID, ";
                sSQL += "WorkstationName FROM Workstations INNER JOIN Sites ON ";
                sSQL += "Workstations.SiteID = Sites.SiteID WHERE WorkstationName=@WorkstationName";
                command.CommandText = sSQL;
                command.CommandType = System.Data.CommandType.Text;
                command.Parameters.AddWithValue("@WorkstationName", sHost);

                // Retrieve the site information details.
                SqlDataReader dataReader = command.ExecuteReader();
                // Only the first matching workstation row is used.
                while (dataReader.Read())
                {
                    siteDescr = dataReader["SiteDescr"].ToString();
                    siteId = dataReader["SiteID"].ToString();
                    dataReader["WorkstationID"].ToString();
                    break;
                }
                dataReader.Close();
                // Clearing the parameters is needed because the INSERT below reuses this command
                // and uses no parameters.
                command.Parameters.Clear();

                string sUser = _winName != string.Empty ? _winName : Environment.UserName;

                // Insert the provided data into the OperatorLog table.
                sSQL = "INSERT INTO OperatorLog (SecurityDomain, SecurityDomainID, OperatorName, " + Environment.NewLine;
                sSQL += "OperatorID, WorkstationName, WorkstationID, DateTime, ActionTaken, ObjectName, " + Environment.NewLine;
                sSQL += "ObjectID, ObjectValue, Reason) " + Environment.NewLine;
                sSQL += "VALUES (" + Environment.NewLine;
                // siteId is inserted without quotes as a number. If no workstation matched, it is
                // empty, the VALUES list gets an empty slot, and the INSERT fails into the wrapped
                // exception.
                sSQL += "'" + UtilityFunctions.SQLSafe(siteDescr) + "'," + siteId + ",'" + UtilityFunctions.SQLSafe(sUser) + "'," + Environment.NewLine;
                sSQL += VelocityClient.OperatorID.ToString() + ",'" + UtilityFunctions.SQLSafe(sHost) + "'," + VelocityClient.WorkstationID.ToString() + "," + Environment.NewLine;
                // This uses local time in a fixed yyyy-MM-dd HH:mm:ss form, which does not depend
                // on the thread culture.
                sSQL += "'" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "','" + UtilityFunctions.SQLSafe(sActionTaken) + "'," + Environment.NewLine;
                sSQL += "'" + UtilityFunctions.SQLSafe(sObjectName) + "'," + iObjectId.ToString() + ",'" + UtilityFunctions.SQLSafe(sObjectValue) + "'," + Environment.NewLine;
                sSQL += "'" + UtilityFunctions.SQLSafe(sReason) + "'" + Environment.NewLine;
                sSQL += ")";
                command.CommandText = sSQL;
                command.CommandType = System.Data.CommandType.Text;
                command.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in UtilityFunctions.DetailLogEvent: {0}",
                    ex.Message);
                UtilityFunctions.LogError("UtilityFunctions.DetailLogEvent Exception Stack Trace: {0}",
                    ex.StackTrace);
                UtilityFunctions.LogError("UtilityFunctions.DetailLogEvent Exception Source: {0}",
                    ex.Source);

                throw new Exception("An Exception has occurred in UtilityFunctions.DetailLogEvent: " + ex.Message);
            }
            finally
            {
                if (sqlConnect != null)
                {
                    ReleaseConnection(sqlConnect);
                }
            }
        }

        /// <summary>
        /// PackDeletedFGExtensionParam method
        /// </summary>
        /// <param name="iFGIndex"></param>
        /// <param name="sExtensionId"></param>
        /// <returns></returns>
        public int PackDeletedFGExtensionParam(byte iFGIndex, int sExtensionId)
        {
            // Reads the extension text for the given ID (only the first row; empty if none) and
            // packs it with the function-group index through PackFungusParms. The return inside
            // try still runs finally, so the connection is released.
            string extension = "";
            ISQLConnect sqlConnect = null;

            try
            {
                sqlConnect = GetConnection();
                SqlCommand command = sqlConnect.Connection.CreateCommand();

                // Set up the command string to be able to retrieve all the
                // FunctionGroupExtension information in the database matching
                // the specified ExtensionID.
                command.CommandText = "sp_FetchFunctionGroupExtension";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@FunctionGroupExtensionId", sExtensionId);
                SqlDataReader myReader = command.ExecuteReader();

                // Read the results.
                while (myReader.Read())
                {
                    // Returned value will be the two character extension.
                    extension = myReader["Extension"].ToString();
                    break;
                }

                // Clear the stored procedure parameters.
                command.Parameters.Clear();
                myReader.Close();

                return PackFungusParms(iFGIndex, extension);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in PackDeletedFGExtensionParam: {0}",
                    ex.Message);
                UtilityFunctions.LogError("PackDeletedFGExtensionParam Exception Stack Trace: {0}",
                    ex.StackTrace);
                UtilityFunctions.LogError("PackDeletedFGExtensionParam Exception Source: {0}",
                    ex.Source);

                throw new Exception("Exception has occurred in PackDeletedFGExtensionParam: " + ex.Message);
            }
            finally
            {
                if (sqlConnect != null)
                {
                    ReleaseConnection(sqlConnect);
                }
            }
        }

        /// <summary>
        /// PackFungusParms method
        /// packs the parameters to properly delete a door group extension
        /// </summary>
        /// <param name="fgi"></param>
        /// <param name="sExtension"></param>
        /// <returns></returns>
        private int PackFungusParms(byte fgi, string sExtension)
        {
            // Packs the index and two character codes into one int: fgi times 65536, plus the
            // first code times 256, plus the second code. Example: fgi 2 and extension "5" become
            // "5 ", giving codes 5 and 255. The result is 2*65536 + 5*256 + 255 = 132607.
            string csFGText = null;
            byte[] btFCode = new byte[2];

            // Handle trailing spaces.
            if (sExtension.Length == 0)
            {
                // Padding with spaces guarantees the two-character indexing below never goes out
                // of range.
                sExtension = "  ";
            }
            else if (sExtension.Length == 1)
            {
                sExtension += " ";
            }

            // Always use two characters for the extension.
            if (sExtension.Length > 2)
            {
                csFGText = sExtension.Substring(0, 2);
            }
            else
            {
                csFGText = sExtension;
            }

            // Translate the characters into their numeric values.
            for (int i = 0; i < 2; i++)
            {
                if (csFGText[i] == ' ')
                {
                    // A space, including one added as padding, is coded as 255.
                    btFCode[i] = (byte)255;
                }
                else
                {
                    // Val is given a single character, so a digit gives 0 to 9 and any other
                    // character, such as "A", gives 0.
                    btFCode[i] = (byte)Val(csFGText[i].ToString());
                }
            }

            // Return translated string.
            return (fgi * 65536) + (btFCode[0] * 256) + btFCode[1];
        }

        /// <summary>
        /// Val takes a string holding a numeric value and returns
        /// an integer value
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private int Val(string value)
        {
            // Returns the integer formed by the leading digits of value: "12ab" gives 12. The
            // pattern is anchored with ^, so at most one match is found.
            string strTemp = string.Empty;

            foreach (System.Text.RegularExpressions.Match match in
                System.Text.RegularExpressions.Regex.Matches(value, @"^\d+"))
            {
                strTemp += match.ToString();
            }

            int nTemp = 0;

            // The TryParse result is ignored. No leading digits, or a number too large for int,
            // leaves nTemp at 0.
            int.TryParse(strTemp, out nTemp);

            return nTemp;
        }

        /// <summary>
        /// InitOperatorPermissions method
        /// </summary>
        public void InitOperatorPermissions()
        {
            // Fetches permission components for the current operator and workstation over one
            // borrowed connection. Errors from GetConnection propagate. Errors in the lookups are
            // swallowed, which leaves any fields not yet assigned at their earlier values. The
            // connection is released after the try.
            ISQLConnect myConnect = GetConnection();

            try
            {
                // Retrieve the DoorGroup component.
                _DoorGroupComponent = ComponentSupport.GetComponentPermission
                    (VelocityAdapter.ComponentTypes.eComponentDoorGroup,
                    _VelServer.OperatorID, _VelServer.WorkstationID, myConnect);

                _MasterDoorGroupComponent = ComponentSupport.GetComponentPermission
                    (VelocityAdapter.ComponentTypes.eComponentMasterDoorGroup,
                    _VelServer.OperatorID, _VelServer.WorkstationID, myConnect);

                // For any other version, _ReaderGroupComponent is left unchanged, so it stays null
                // unless it was set before.
                if (_VelServer.Version == VelocityAdapter.VelocityVersion.eVersion57 ||
                    _VelServer.Version == VelocityAdapter.VelocityVersion.eVersion58)
                {
                    _ReaderGroupComponent = ComponentSupport.GetComponentPermission
                        (VelocityAdapter.ComponentTypes.eComponentDoorGroup,
                        _VelServer.OperatorID, _VelServer.WorkstationID, myConnect);
                }
            }
            catch { }

            // Release the connection.
            ReleaseConnection(myConnect);
        }

        #endregion
    }
}
