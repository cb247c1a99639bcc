/*
 * Exposes door groups, master door groups, controllers, time zones and readers from a Velocity
 * server through one object that owns a DoorUtil helper. An Init overload must run first. It
 * rejects a disconnected server, builds the DoorUtil with either an application role or mixed-mode
 * credentials, opens its connection pool and loads operator permissions. The group lookups borrow
 * a pooled connection, run one scalar query, hand the connection back and only then act on the
 * result. The other getters wrap the shared helper in a new object or enumerator, and Dispose
 * tears the pool down.
 */
using System;
using System.Collections.Generic;
using VelocityAdapter;
using VelocityAdapter.Exceptions;
using VelocityDoorGroups.Doors;
using VelocityDoorGroups.MasterDoors;
using VelocityDoorGroups.Readers;
using VelocityDoorGroups.ControllerPanels;
using VelocityDoorGroups.TimeZones;
using VelocityDoorGroups.Utilities;

namespace VelocityDoorGroups
{
    public class VelocityDGAdapter : IDisposable
    {
        #region Member Variables

        private VelocityServer _VelServer = null;
        /// <summary>
        /// Created by the private Init overloads and passed to every object this class returns. It
        /// is null before Init and after Dispose, and the query methods then fail with
        /// NullReferenceException on GetConnection.
        /// </summary>
        private DoorUtil _DoorFunctions = null;

        #endregion

        #region IDisposable Members

        /// <summary>
        /// Kills the helper's connection pool and drops both references. Any exception is
        /// swallowed, and a second call finds _DoorFunctions null and skips the pool step.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (_DoorFunctions != null)
                {
                    _DoorFunctions.KillConnectionPool();
                }
                _VelServer = null;
                _DoorFunctions = null;
            }
            catch { }
        }

        #endregion

        #region Constructor and Initializing Methods

        public VelocityDGAdapter()
        {
        }

        /// <summary>
        /// If the server uses an application role, the role is read from the registry value
        /// ApplicationRole and decrypted. Otherwise an empty role is passed with the role flag
        /// false.
        /// </summary>
        public void Init(VelocityServer oVelServer, bool bEnableLogging)
        {
            string sAppRole = "";
            if (oVelServer.UseApplicationRole)
            {
                //Grab the app role from the registry if we're here.
                Microsoft.Win32.RegistryKey osk = null;
                // A 64-bit process reads the 32-bit registry view under Wow6432Node, and a 32-bit
                // process reads the plain path.
                if(IntPtr.Size == 8)
                {
                    osk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Wow6432Node\Torvodor Electronics\Velocity\Client");
                }
                else if(IntPtr.Size == 4)
                {
                    osk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Torvodor Electronics\Velocity\Client");
                }
                // A missing value yields the default 0, so the text "0" is what reaches
                // DecryptAppRole.
                sAppRole = osk.GetValue("ApplicationRole", 0).ToString();
                osk.Close();
                sAppRole = CommonVMONet.TorvodorEncryption.DecryptAppRole(sAppRole);
            }

            Init(oVelServer, sAppRole, bEnableLogging, oVelServer.UseApplicationRole);
        }

        /// <summary>
        /// The literal true fills the bEnableLogging parameter, so mixed-mode initialization always
        /// turns logging on.
        /// </summary>
        public void InitMixedMode(VelocityAdapter.VelocityServer oVelServer, string userName, string passWord, string winName, string winHost)
        {
            Init(oVelServer, userName, passWord, winName, winHost, true);
        }

        /// <summary>
        /// Windows authentication passes an empty role with the role flag false. The non-Windows
        /// branch lets the registry overload decide from UseApplicationRole whether a role is read.
        /// </summary>
        public void Init(VelocityServer oVelServer, bool bWindowsAuth, bool bEnableLogging)
        {
            if (bWindowsAuth == true)
            {
                Init(oVelServer, "", bEnableLogging, false);
            }
            else
            {
                Init(oVelServer, bEnableLogging);
            }
        }

        public void Init(VelocityServer oVelServer, string sAppRole, bool bEnableLogging)
        {
            Init(oVelServer, sAppRole, bEnableLogging, true);
        }

        /// <summary>
        /// Mixed-mode path: the helper gets an empty app role plus the SQL and Windows credentials
        /// instead of a role.
        /// </summary>
        private void Init(VelocityServer oVelServer, string userName, string passWord, string winName, string winHost, bool bEnableLogging)
        {
            SetLogging(bEnableLogging);
            // The check runs after logging is set, so when logging is on the failure is written
            // before the exception with code VelocityServerNotConnected is thrown.
            if (oVelServer.IsConnected == false)
            {
                UtilityFunctions.LogError("VelocityServer class instance is not connected to Velocity Server.");
                throw new VelocityException("VelocityServer class instance is not connected to Velocity Server.", (int)VelocityException.ErrorCodes.VelocityServerNotConnected);
            }

            _VelServer = oVelServer;
            _DoorFunctions = new DoorUtil(this, oVelServer, string.Empty, false, true, userName, passWord, winName, winHost);
            // The pool is opened before operator permissions are loaded.
            _DoorFunctions.InitConnectionPool();
            _DoorFunctions.InitOperatorPermissions();
            UtilityFunctions.LogInfo("VelocityDGAdapter has been initialized.");
        }


        private void Init(VelocityServer oVelServer, string sAppRole, bool bEnableLogging, bool bUseAppRole)
        {
            SetLogging(bEnableLogging);

            if (oVelServer.IsConnected == false)
            {
                UtilityFunctions.LogError("VelocityServer class instance is not connected to Velocity Server.");
                throw new VelocityException("VelocityServer class instance is not connected to Velocity Server.", (int)VelocityException.ErrorCodes.VelocityServerNotConnected);
            }

            _VelServer = oVelServer;
            _DoorFunctions = new DoorUtil(this, oVelServer, sAppRole, bUseAppRole);
            _DoorFunctions.InitConnectionPool();
            _DoorFunctions.InitOperatorPermissions();
            UtilityFunctions.LogInfo("VelocityDGAdapter has been initialized.");
        }

        #endregion

        #region Misc Methods

        public void SetLogging(bool bEnableLogging) { UtilityFunctions.SetLogging(bEnableLogging); }
        
        #endregion

        #region Door Group Functions

        public IEnumerator<IDoorGroup> GetDoorGroups()
        {
            return new DoorGroups(_DoorFunctions);
        }

        /// <summary>
        /// The trimmed name goes in as a parameter. ExecuteScalar returns null when no row matches,
        /// which becomes a VelocityException. A match is resolved through GetDoorGroupByID, so
        /// lookups by name get the same permission check.
        /// </summary>
        public IDoorGroup GetDoorGroupByName(string sName)
        {
            ISQLConnect oConn = _DoorFunctions.GetConnection();
            System.Data.SqlClient.SqlCommand SQLCmd = oConn.Connection.CreateCommand();
            SQLCmd.CommandText = "Select [DoorGroupID] From [DoorGroups] Where [DoorGroupName] = @DoorGroupName";
            SQLCmd.Parameters.AddWithValue("@DoorGroupName", sName.Trim());
            SQLCmd.CommandType = System.Data.CommandType.Text;
            object oReturned = SQLCmd.ExecuteScalar();

            // The connection goes back to the pool before the result is inspected, so the
            // not-found exception leaves no pooled connection checked out.
            _DoorFunctions.ReleaseConnection(oConn);

            if (oReturned == null)
            {
                throw new VelocityException("No Door Group found for the name '" + sName + "'");
            }

            return GetDoorGroupByID(Int32.Parse(oReturned.ToString()));
        }

        public IDoorGroup GetDoorGroupByID(int iDoorGroupId)
        {
            ISQLConnect oConn = _DoorFunctions.GetConnection();

            // Builds the check from the operator's ID and the door group ID. For example, operator
            // 5 and group 12 produce "OperatorID = 5)" and "ObjectClass = 1 AND [ObjectID] = 12".
            // In this class ObjectClass 1 marks door groups and 2 marks master door groups.
            string sSQLQuery = "Select [Allowed] From Boundaries" + Environment.NewLine +
                               "WHERE [GroupID] in (Select GroupID From OperatorsToGroups Where OperatorID = " + _DoorFunctions.VelocityClient.OperatorID + ")" + Environment.NewLine +
                               "AND [ObjectType] = " + ((int)ObjectTypes.DoorGroupBrowserColumn) + " AND ObjectClass = 1 AND [ObjectID] = " + iDoorGroupId.ToString();

            System.Data.SqlClient.SqlCommand SQLCmd = oConn.Connection.CreateCommand();
            SQLCmd.CommandText = sSQLQuery;
            SQLCmd.CommandType = System.Data.CommandType.Text;
            object oReturned = SQLCmd.ExecuteScalar();

            _DoorFunctions.ReleaseConnection(oConn);

            // Only a stored False denies access. With no Boundaries row the scalar is null and the
            // group is returned. If several of the operator's groups have rows, ExecuteScalar
            // reads only the first row's Allowed. The value is parsed from its text, "True" or
            // "False".
            if ((oReturned != null) && (bool.Parse(oReturned.ToString()) == false))
            {
                throw new VelocityPermissionDeniedException("Access denied: Operator does not have permission to view door group.", 11011);
            }

            return new DoorGroup(_DoorFunctions, iDoorGroupId);
        }

        public IDoorGroup GetNewDoorGroup()
        {
            return new DoorGroup(_DoorFunctions);
        }

        public int GetDoorGroupCount()
        {
            ISQLConnect oConn = _DoorFunctions.GetConnection();
            // Counts the Boundaries rows for door groups (ObjectClass 1) where one of the
            // operator's groups has Allowed = 1. The scalar's text is parsed into the returned
            // int.
            string sSQLQuery = "SELECT Count([ObjectID]) FROM [Boundaries]" + Environment.NewLine +
                                "WHERE [GroupID] in (Select GroupID From OperatorsToGroups Where OperatorID = " + _DoorFunctions.VelocityClient.OperatorID + ")" + Environment.NewLine +
                                "AND [ObjectType] = " + ((int)ObjectTypes.DoorGroupBrowserColumn) + " AND ObjectClass = 1 AND Allowed = 1";
            System.Data.SqlClient.SqlCommand SQLCmd = oConn.Connection.CreateCommand();
            SQLCmd.CommandText = sSQLQuery;
            SQLCmd.CommandType = System.Data.CommandType.Text;
            // The command runs before its connection is handed back to the pool.
            int iCount = Int32.Parse(SQLCmd.ExecuteScalar().ToString());
            _DoorFunctions.ReleaseConnection(oConn);
            return iCount;
        }

        #endregion

        #region MasterDoorGroup Functions

        public IEnumerator<IMasterDoorGroup> GetMasterDoorGroups()
        {
            return new MasterDoorGroups(_DoorFunctions);
        }

        /// <summary>
        /// Follows the same flow as GetDoorGroupByName against MasterDoorGroups, ending in
        /// GetMasterDoorGroupByID for the permission check.
        /// </summary>
        public IMasterDoorGroup GetMasterDoorGroupByName(string sMasterDoorGroupName)
        {
            ISQLConnect oConn = _DoorFunctions.GetConnection();
            System.Data.SqlClient.SqlCommand SQLCmd = oConn.Connection.CreateCommand();
            SQLCmd.CommandText = "Select [MasterDoorGroupID] From [MasterDoorGroups] Where [MasterDoorGroupName] = @MasterDoorGroupName";
            SQLCmd.Parameters.AddWithValue("@MasterDoorGroupName", sMasterDoorGroupName.Trim());
            SQLCmd.CommandType = System.Data.CommandType.Text;
            object oReturned = SQLCmd.ExecuteScalar();

            _DoorFunctions.ReleaseConnection(oConn);

            if (oReturned == null)
            {
                throw new VelocityException("No Master Door Group found for the name '" + sMasterDoorGroupName + "'");
            }

            return GetMasterDoorGroupByID(Int32.Parse(oReturned.ToString()));
        }


        public IMasterDoorGroup GetMasterDoorGroupByID(int iMasterDoorGroupID)
        {
            ISQLConnect oConn = _DoorFunctions.GetConnection();

            // Uses the same permission query as for door groups, with ObjectClass 2; ObjectType
            // stays DoorGroupBrowserColumn.
            string sSQLQuery = "Select [Allowed] From Boundaries" + Environment.NewLine +
                               "WHERE [GroupID] in (Select GroupID From OperatorsToGroups Where OperatorID = " + _DoorFunctions.VelocityClient.OperatorID + ")" + Environment.NewLine +
                               "AND [ObjectType] = " + ((int)ObjectTypes.DoorGroupBrowserColumn) + " AND ObjectClass = 2 AND [ObjectID] = " + iMasterDoorGroupID.ToString();

            System.Data.SqlClient.SqlCommand SQLCmd = oConn.Connection.CreateCommand();
            SQLCmd.CommandText = sSQLQuery;
            SQLCmd.CommandType = System.Data.CommandType.Text;
            object oReturned = SQLCmd.ExecuteScalar();

            _DoorFunctions.ReleaseConnection(oConn);

            // As with door groups, a missing row allows access, and only a stored False raises
            // error 11012.
            if ((oReturned != null) && (bool.Parse(oReturned.ToString()) == false))
            {
                throw new VelocityPermissionDeniedException("Access denied: Operator does not have permission to view master door group.", 11012);
            }

            return new MasterDoorGroup(iMasterDoorGroupID, _DoorFunctions);
        }


        public IMasterDoorGroup GetNewMasterDoorGroup()
        {
            return new MasterDoorGroup(_DoorFunctions);
        }
        #endregion

        #region DGController functions

        public IEnumerator<IDGController> GetVelocityControllers()
        {
            return new DGControllers(_DoorFunctions);
        }

        /// <summary>
        /// Unlike the group lookups, no Boundaries query runs here before the controller object is
        /// built.
        /// </summary>
        public IDGController GetControllerByID(int iControllerId)
        {
            return new DGController(_DoorFunctions, iControllerId);
        }
        #endregion


        #region TimeZone functions

        public IEnumerator<ITimeZone> GetTimeZones()
        {
            return new TimeZoneCollection(_DoorFunctions);
        }

        public ITimeZone GetTimeZoneByID(int iTimeZoneID)
        {
            return new TimeZones.TimeZone(iTimeZoneID, _DoorFunctions);
        }
        /// <summary>
        /// Builds a new collection only to ask it for its count.
        /// </summary>
        public int GetTimeZoneCount()
        {
            TimeZoneCollection oReaders = new TimeZoneCollection(_DoorFunctions);
            return oReaders.GetTimeZoneCount();
        }


        #endregion

        #region Reader functions

        public IReader GetReaderByID(int iReaderID)
        {
            return new Reader(iReaderID, _DoorFunctions);
        }

        public int GetReaderCount()
        {
            VelocityReaders oReaders = new VelocityReaders(_DoorFunctions);
            return oReaders.GetReaderCount();
        }

        /// <summary>
        /// Each call returns a new enumerator over the readers, sharing the same helper.
        /// </summary>
        public System.Collections.Generic.IEnumerator<IReader> GetReaders()
        {
            return new VelocityReaders(_DoorFunctions); //IEnumerator<IReader> interface class.
        }

        public System.Collections.Generic.IEnumerator<IReaderGroup> GetReaderGroups()
        {
            return new ReaderGroups(_DoorFunctions); //IEnumerator<IReaderGroup> interface class.
        }
        #endregion
    }
}
