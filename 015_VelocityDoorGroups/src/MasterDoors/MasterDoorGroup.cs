/*
 * Loads, edits, saves and deletes one master door group row together with its links to door
 * groups, and turns each change into controller download transactions. The door group links are
 * loaded lazily into two lists, an original snapshot and an editable copy, and the master access
 * zones are kept as a before list read from the database and an after list rebuilt from the
 * current door groups. Update validates the name, takes a short path when nothing relevant
 * changed, runs slot, zone and conflict checks, then writes the group row, its links and its
 * access zones, queueing credential and function group updates per controller. Delete counts
 * affected credentials and function groups, removes them per before zone, drops zones no other
 * group uses and deletes the row. Each call reuses one SqlCommand whose parameters are cleared
 * after every use, and both calls end the collected transaction batches and log door group
 * differences.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;
using System.Data.OleDb;
using VelocityAdapter;
using VelocityAdapter.Exceptions;
using VelocityDoorGroups.Doors;
using VelocityDoorGroups.AccessZones;
using VelocityDoorGroups.AccessConflicts;
using VelocityDoorGroups.Exceptions;
using VelocityDoorGroups.Utilities;
using VelocityDoorGroups.FunctionGroups;

namespace VelocityDoorGroups.MasterDoors
{
    /// <summary>
    /// Holds the editable state of one master door group. _IsNew decides whether Update inserts or
    /// updates and whether Delete is allowed. The same instance stays usable after a save, because
    /// CleanUp reloads its lists, and after a delete, because DeleteCleanup resets it to the state
    /// of a new group.
    /// </summary>
    internal class MasterDoorGroup : IMasterDoorGroup
    {
        /// <summary>
        /// Stays -1 until the row exists. SetMasterDoorGroupData replaces it with the output ID on
        /// insert, and DeleteCleanup sets it back to -1, so every query keyed on this field
        /// receives -1 while the group is unsaved.
        /// </summary>
        private int _MasterDoorGroupID = -1;
        private string _MasterDoorGroupName = "";
        private bool _Tag;
        private bool _Alert;
        /// <summary>
        /// True for objects built by the first constructor. The loading constructor clears it once
        /// the row is found, CleanUp clears it after a successful save, and DeleteCleanup sets it
        /// again.
        /// </summary>
        private bool _IsNew = true;
        /// <summary>
        /// Permission component taken from DoorUtil; its CanAddNew, CanSave and CanDelete flags
        /// gate the new-group constructor, Update and Delete respectively.
        /// </summary>
        private IComponent _Security;
        /// <summary>
        /// _OriginalDoorGroups is the list as loaded, _DoorGroups the edited list. Both start out
        /// holding the same DoorGroup objects, and MasterDoorGroupChanged and LogDoorGroupChanges
        /// compare the two by DoorGroupID.
        /// </summary>
        private List<DoorGroup> _OriginalDoorGroups = new List<DoorGroup>();
        private List<DoorGroup> _DoorGroups = new List<DoorGroup>();
        /// <summary>
        /// Set by InitializeDoorGroupCollection; every accessor that reads the lists loads them on
        /// first use when it is false, and DeleteCleanup clears it again.
        /// </summary>
        private bool _CollectionInit = false;        
        /// <summary>
        /// Access zones this group already has in the database, one entry per row read by
        /// BuildBeforeMasterAccessZone. _BeforeMAZInit keeps Update and Delete from reading them a
        /// second time.
        /// </summary>
        private List<MasterAccessZone> _BeforeMAZ = new List<MasterAccessZone>();
        private bool _BeforeMAZInit = false;
        /// <summary>
        /// Access zones the edited door group list needs, built by BuildAfterMasterAccessZone with
        /// one entry per controller; SetMasterAccessZoneData then fills in their IDs and indexes.
        /// </summary>
        private List<MasterAccessZone> _AfterMAZ = new List<MasterAccessZone>();
        /// <summary>
        /// Transaction IDs begun during one Update or Delete. They are ended together through
        /// EndTransactionBatch and cleared by ResetResults and both cleanup methods.
        /// </summary>
        private List<int> _Transactions = new List<int>();
        private DoorUtil _DoorFunctions;
        /// <summary>
        /// Single result object returned by Update and Delete. Its fields are reset at the start of
        /// each call, so a caller keeping the returned reference sees it change on the next call.
        /// </summary>
        private DoorGroupResult _ModifyResult = new DoorGroupResult();

        #region Constructors
        /// <summary>
        /// Starts a new, unsaved group. Throws VelocityPermissionDeniedException with code 11013
        /// when the operator lacks add permission, so the object is never handed out in that case.
        /// </summary>
        public MasterDoorGroup(DoorUtil dFunctions)
        {
            _DoorFunctions = dFunctions;
            _Security = _DoorFunctions.MasterDoorGroupComponent;
            if (!_Security.CanAddNew)
                throw new VelocityPermissionDeniedException("Access denied: Operator does not have permission to add new master door groups.", 11013);
        }

        /// <summary>
        /// Loads name, Tag and Alert for an existing ID. A missing row throws VelocityException,
        /// and _Security is only assigned on the found path. This constructor checks no permission
        /// flag itself; Update and Delete check theirs later.
        /// </summary>
        public MasterDoorGroup(int iMasterDoorGroupId, DoorUtil dFunctions)
        {
            _DoorFunctions = dFunctions;
            ISQLConnect cn = _DoorFunctions.GetConnection();

            // The command belongs to the connection from GetConnection and is only usable until
            // ReleaseConnection runs in the finally block.
            SqlCommand command = cn.Connection.CreateCommand();
            command.CommandType = System.Data.CommandType.Text;
            // Select * returns every column, but only MasterDoorGroupName, Tag and Alert are read
            // below.
            command.CommandText = "Select * From [MasterDoorGroups] Where [MasterDoorGroupID] = " + iMasterDoorGroupId.ToString();
            SqlDataReader reader = null;
            try
            {
                reader = command.ExecuteReader();

                // The connection is released on every path, also when Tag or Alert does not parse.
                if (reader.HasRows)
                {
                    // Each row overwrites the three fields, so if more than one row matched, the
                    // values of the last row remain.
                    while (reader.Read())
                    {
                        this._MasterDoorGroupName = reader["MasterDoorGroupName"].ToString();
                        this._Tag = bool.Parse(reader["Tag"].ToString());
                        this._Alert = bool.Parse(reader["Alert"].ToString());
                    }
                    this._IsNew = false;
                    this._MasterDoorGroupID = iMasterDoorGroupId;
                    this._Security = _DoorFunctions.MasterDoorGroupComponent;
                    return;
                }

                // Reached only when the query returned no rows; the finally block still closes the
                // reader and releases the connection before the exception leaves the constructor.
                throw new VelocityException("Master Door Group [" + iMasterDoorGroupId.ToString() + "] does not exist.");
            }
            finally
            {
                if (reader != null)
                    reader.Close();
                _DoorFunctions.ReleaseConnection(cn);
            }
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Read-only: -1 for an unsaved or deleted group, otherwise the stored ID or the one
        /// assigned by the first successful Update.
        /// </summary>
        public int MasterDoorGroupID
        {
            get { return _MasterDoorGroupID; }
        }

        /// <summary>
        /// Setting the name only changes memory. Update validates it, and because
        /// MasterDoorGroupChanged ignores the name, a name-only change is saved through the short
        /// path.
        /// </summary>
        public string MasterDoorGroupName
        {
            get { return _MasterDoorGroupName; }
            set { this._MasterDoorGroupName = value; }
        }

	    /// <summary>
	    /// Tag and Alert are copied into every after zone by BuildAfterMasterAccessZone, and a
	    /// changed value on a group that has door groups makes Update take the full path.
	    /// </summary>
	    public bool Tag
	    {
		    get { return _Tag;}
		    set { _Tag = value;}
	    }

        public bool Alert
        {
            get { return _Alert; }
            set { _Alert = value; }
        }

        /// <summary>
        /// Loads the door group lists on first access, then wraps the edited list in a new
        /// DoorGroups enumerator.
        /// </summary>
        public IEnumerator<IDoorGroup> DoorGroups
        {
            get
            {
                if (!_CollectionInit)
                    InitializeDoorGroupCollection();

                return new DoorGroups(_DoorGroups);
            }
        }

        /// <summary>
        /// Counts the edited list, so it includes door groups added and excludes those removed
        /// since the last load.
        /// </summary>
        public int DoorGroupCount
        {
            get
            {
                if (!this._CollectionInit)
                    InitializeDoorGroupCollection();
                return _DoorGroups.Count;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Builds a DoorGroup from the ID first, then compares its DoorGroupID against the edited
        /// list. A duplicate is only logged as a warning and the list is left unchanged. Nothing
        /// reaches the database until Update.
        /// </summary>
        public void AddDoorGroup(int iDoorGroupId)
        {
            if (!_CollectionInit)
                InitializeDoorGroupCollection();

            DoorGroup oGoorGroup = new DoorGroup(_DoorFunctions, iDoorGroupId);

            bool isExisted = false;
            for (int i = 0; i < _DoorGroups.Count; i++)
            {
                if (_DoorGroups[i].DoorGroupID == oGoorGroup.DoorGroupID)
                {
                    isExisted = true;
                    break;
                }
            }
            if (!isExisted)
            {
                _DoorGroups.Add(oGoorGroup);
            }
            else
            {
                UtilityFunctions.LogWarn(string.Format("Tried to add door group id {0} that already exists in master door group.", iDoorGroupId));
            }
        }

        /// <summary>
        /// Linear search of the edited list, so the answer reflects pending adds and removes rather
        /// than the stored links.
        /// </summary>
        public bool DoorGroupExists(int iDoorGroupId)
        {
            if (!_CollectionInit)
                InitializeDoorGroupCollection();
            for (int i = 0; i < _DoorGroups.Count; i++)
            {
                if (_DoorGroups[i].DoorGroupID == iDoorGroupId)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Removes the first entry with the ID; an ID not in the list is ignored without a log
        /// entry. The change is persisted only by Update.
        /// </summary>
        public void RemoveDoorGroup(int iDoorGroupId)
        {
            if (!_CollectionInit)
                InitializeDoorGroupCollection();
            int index = -1;
            for (int i = 0; i < _DoorGroups.Count; i++)
            {
                if (_DoorGroups[i].DoorGroupID == iDoorGroupId)
                {
                    index = i;
                    break;
                }
            }
            if (index > -1)
            {
                _DoorGroups.RemoveAt(index);
            }
        }

        #endregion

        #region Private Methods
        /// <summary>
        /// Reloads both lists from the DoorGroups loader for the current ID and puts the same
        /// DoorGroup objects into the snapshot and the edited list, so any pending edits are
        /// discarded. The flag is set before loading starts.
        /// </summary>
        private void InitializeDoorGroupCollection()
        {
            _CollectionInit = true;
            DoorGroups groups = new DoorGroups(_DoorFunctions, _MasterDoorGroupID);
            System.Collections.IEnumerator iEnumerator = groups.GetEnumerator();
            _OriginalDoorGroups.Clear();
            _DoorGroups.Clear();
            while (iEnumerator.MoveNext())
            {
                DoorGroup oDoorGroup = iEnumerator.Current as DoorGroup;
                _OriginalDoorGroups.Add(oDoorGroup);
                _DoorGroups.Add(oDoorGroup);
            }
        }

        /// <summary>
        /// Compares snapshot and edited list by DoorGroupID in both directions and writes one
        /// detail log event per removed and per added group. Example: original {1,2} and edited
        /// {2,3} log group 1 as deleted and group 3 as added. It must run before CleanUp or
        /// DeleteCleanup clear the lists.
        /// </summary>
        private void LogDoorGroupChanges()
        {
            int index = 0;
            // For each original group, index counts the edited entries passed before a match;
            // index reaches the edited list's length only when there was no match.
            for (int i = 0; i < _OriginalDoorGroups.Count; i++)
            {
                index = 0;
                for (int j = 0; j < _DoorGroups.Count; j++)
                {
                    if (_DoorGroups[j].DoorGroupID == _OriginalDoorGroups[i].DoorGroupID)
                    {
                        break;
                    }
                    index++;
                }
                if (index >= _DoorGroups.Count)
                {
                    //A door group was removed from master door group
                    _DoorFunctions.DetailLogEvent(_OriginalDoorGroups[i].DoorGroupName + " was deleted from " + _MasterDoorGroupName, "Master Door Group", _MasterDoorGroupID, _MasterDoorGroupName, "");
                }
            }

            // Same search the other way: an edited group whose index reaches the original list's
            // length was added.
            for (int i = 0; i < _DoorGroups.Count; i++)
            {
                index = 0;
                for (int j = 0; j < _OriginalDoorGroups.Count; j++)
                {
                    if (_DoorGroups[i].DoorGroupID == _OriginalDoorGroups[j].DoorGroupID)
                    {
                        break;
                    }
                    index++;
                }
                if (index >= _OriginalDoorGroups.Count)
                {
                    //A new door group was added to master door group
                    _DoorFunctions.DetailLogEvent(this._DoorGroups[i].DoorGroupName + " was added to " + _MasterDoorGroupName, "Master Door Group", _MasterDoorGroupID, _MasterDoorGroupName, "");
                }
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Needs delete permission and a stored row. Under the group lock it counts affected
        /// credentials and function groups and refuses if any exist unless bModifyRelatedItems is
        /// true. It then queues removals per before zone, deletes related rows, drops zones no
        /// other group references, deletes the row, ends the transaction batches and resets the
        /// object to a new group.
        /// </summary>
        public IDoorGroupResult Delete(bool bModifyRelatedItems)
        {
            if (!_Security.CanDelete)
                throw new VelocityPermissionDeniedException("Access denied: Operator does not have permission to delete master door groups.", 11009);

            // _IsNew is true for unsaved and for already deleted objects, so a second Delete on
            // the same object throws here.
            if (_IsNew)
                throw new VelocityException("Unable to delete master door group that does not exist.");

            ISQLConnect cn = null;
            UtilityFunctions.LogInfo("Deleting door group......");
            SqlCommand command;
	        bool bComponentGranted = false;

            try
            {
                cn = _DoorFunctions.GetConnection();
                command = cn.Connection.CreateCommand();
                // The existing zones are read before anything is deleted; they drive the
                // per-controller removals and the zone cleanup that follow.
                if (!_BeforeMAZInit)
                {
                    this.BuildBeforeMasterAccessZone(command);
                }

                // Clears queued transactions and the result fields so messages from an earlier
                // call do not carry over.
                ResetResults();


                // When the group lock is not granted, control skips to the failure result below
                // without changing any data.
                if (MasterDoorGroupSupport.LockMasterDoorGroup(_DoorFunctions, _MasterDoorGroupID))
                {
                    // From here the finally block releases the locks and the component unless the
                    // success path has already done so and cleared this flag.
                    bComponentGranted = true;
                    int UsersAffected = 0;
                    int FunctionGroupsAffected = 0;

                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.CommandText = "SL_MDG_FetchMasterDoorGroupUsersAndCredentials";
                    command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                    SqlDataReader reader = command.ExecuteReader();
                    // Parameters are cleared right after each execution because the same command
                    // is reused for every later call; leftovers would be sent with the next
                    // procedure.
                    command.Parameters.Clear();
                    while (reader.Read())
                    {
                        // Each affected credential is logged and counted; the count only decides
                        // whether the delete may continue.
                        UtilityFunctions.LogInfo("Person ID [{0}] '{1}, {2}' with Credential ID [{3}] '{4}' will be affected by deleting Master Door Group '{5}'.", reader["HostUserID"], reader["LastName"], reader["FirstName"], reader["CredentialID"], reader["HostDescription"], _MasterDoorGroupName);
                        UsersAffected++;
                    }
                    reader.Close();

                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.CommandText = "SL_MDG_FetchMasterDoorGroupFGsAndFGExts";
                    command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                    reader = command.ExecuteReader();
                    command.Parameters.Clear();
                    while (reader.Read())
                    {
                        // An empty CustomizedFunctionName logs the stock FunctionName; otherwise
                        // the customized name is logged.
                        if (reader["CustomizedFunctionName"].ToString().Equals(""))
                            UtilityFunctions.LogInfo("Function Group '{0}' Extension [{1}] with function name '{2}' will be affected by deleting Master Door Group '{3}'.", reader["FunctionGroupName"], reader["Extension"], reader["FunctionName"], _MasterDoorGroupName);
                        else
                            UtilityFunctions.LogInfo("Function Group '{0}' Extension [{1}] with function name '{2}' will be affected by deleting Master Door Group '{3}'.", reader["FunctionGroupName"], reader["Extension"], reader["CustomizedFunctionName"], _MasterDoorGroupName);
                        FunctionGroupsAffected++;
                    }
                    reader.Close();

                    // Example: 3 credential rows, 0 function group rows and bModifyRelatedItems
                    // false give a failed result. The finally block still releases the group lock
                    // and component, since bComponentGranted is already true.
                    if ((UsersAffected > 0 || FunctionGroupsAffected > 0) && !bModifyRelatedItems)
                    {
                        this._ModifyResult.FailMessage = "Unable to delete master door group. There are credentials and function groups associated with master door group.";
                        this._ModifyResult.Success = false;
                        return this._ModifyResult;
                    }


                    // Locks for the affected credentials and function groups are requested only
                    // after the related-items check, so a refused delete does not ask for them.
                    if (!MasterDoorGroupSupport.ObtainLocks(_DoorFunctions, _MasterDoorGroupID, _MasterDoorGroupName))
                    {
                        this._ModifyResult.FailMessage = "Failed to obtain locks for credentials and function groups associated with master door group.";
                        this._ModifyResult.Success = false;
                        return this._ModifyResult;
                    }

                    // BeforeLength stays -1 when there are no zones, which makes both loops over
                    // it run zero times.
                    int BeforeLength = -1;
                    if (this._BeforeMAZ.Count > 0)
                        BeforeLength = this._BeforeMAZ.Count;
                    
                    // Per zone, queues credential removal on its controller, function group
                    // extension removal, and removal of credentials reached through function
                    // groups, in that order.
                    for (int x = 0; x < BeforeLength; x++)
		            {                        
                        this.UpdateUserCredentialsInMDG(command, ModifyMethod.DELETE, this._BeforeMAZ[x].ControllerID, this._BeforeMAZ[x].MasterAccessZoneIndex);  
                        this.UpdateFunctionGroups(command, ModifyMethod.DELETE, this._BeforeMAZ[x].ControllerID, this._BeforeMAZ[x].MasterAccessZoneIndex);
                        this.UpdateUserCredentialsInFG(command, ModifyMethod.DELETE, this._BeforeMAZ[x].ControllerID);
                    }


                    // Released once the removals are queued. If an exception occurs after this,
                    // the finally block calls ReleaseLocks again, because bComponentGranted is
                    // still true until the component is released.
                    MasterDoorGroupSupport.ReleaseLocks(_DoorFunctions, _MasterDoorGroupID, _MasterDoorGroupName);

                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    // Removes the rows tying credentials and function group extensions to this
                    // group before the zones and the group row are deleted.
                    command.CommandText = "SL_MDG_DeleteUserCredentialFunctionbyMDG";
                    command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                    command.ExecuteNonQuery();
                    command.Parameters.Clear();

                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.CommandText = "SL_MDG_DeleteFunctionGroupExtensionFunctionsbyMDG";
                    command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                    command.ExecuteNonQuery();
                    command.Parameters.Clear();
                    // Reloads both lists from the database, which drops pending edits; because
                    // snapshot and edited list then hold the same objects, LogDoorGroupChanges
                    // below finds no differences.
                    InitializeDoorGroupCollection();
                    for (int x = 0; x < BeforeLength; x++)
		            {
                        
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_FetchMAZusedbyOtherMDG";
                        command.Parameters.AddWithValue("@MAZID", this._BeforeMAZ[x].MasterAccessZoneID);
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        reader = command.ExecuteReader();
                        command.Parameters.Clear();
                        // A zone is deleted and its removal downloaded only when no other master
                        // door group uses it; shared zones stay untouched.
                        if (!reader.HasRows)
                        {
                            MasterDoorGroupSupport.DeleteMasterAccessZone(_DoorFunctions, this._BeforeMAZ[x].MasterAccessZoneID);
                            this.DownloadMasterAccessZone(this._BeforeMAZ[x].ControllerID, this._BeforeMAZ[x].MasterAccessZoneID);
                        }
                        reader.Close();                        
		            }

                    
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.CommandText = "SL_MDG_DeleteMasterDoorGroup";
                    command.Parameters.AddWithValue("@MasterDoorGroupID", _MasterDoorGroupID);
                    command.ExecuteNonQuery();                    
                    command.Parameters.Clear();                    
                    // Transactions returned by MasterDoorGroupSupport.OptimizeTransactions are
                    // ended before the ones collected in _Transactions.
                    List<int> MDGTransactions = MasterDoorGroupSupport.OptimizeTransactions(_DoorFunctions);
                    _DoorFunctions.EndTransactionBatch(MDGTransactions);

                    _DoorFunctions.EndTransactionBatch(_Transactions);
                    LogDoorGroupChanges();
                    _DoorFunctions.VelocityClient.SendMessage("Deleted", "Master Door Group", _MasterDoorGroupID.ToString(), _MasterDoorGroupName, 1174);
                    // Released here and the flag cleared, so the finally block does not release
                    // the locks or the component a second time.
                    _DoorFunctions.ReleaseComponent((int)ComponentTypes.CompTypeMasterDoorGroup, _MasterDoorGroupID, "");
                    bComponentGranted = false;

                    UtilityFunctions.LogInfo("Master Door Group [ID={0}] '{1}' has been deleted.", _MasterDoorGroupID, _MasterDoorGroupName);
                    this._ModifyResult.SuccessMessage = "Master Door Group [" + _MasterDoorGroupID.ToString() + "] '" + _MasterDoorGroupName + "' has been deleted.";
                    this._ModifyResult.Success = true;
                    // DeleteCleanup runs after the messages are built, because they use the ID and
                    // name it clears.
                    this.DeleteCleanup();

                    return this._ModifyResult;
                }
                // Lock not granted: nothing has been changed, and bComponentGranted is false, so
                // the finally block only returns the connection.
                UtilityFunctions.LogInfo("Failed to delete master door group: Unable to obtain lock for Master Door Group [ID={0}] '{1}'.", _MasterDoorGroupID, _MasterDoorGroupName);
                this._ModifyResult.FailMessage = "Failed to delete master door group: Unable to obtain lock for master door group [" + _MasterDoorGroupID.ToString() + "] '" + _MasterDoorGroupName + "'.";
                this._ModifyResult.Success = false;
                return this._ModifyResult;
                
            }
            catch (SqlException e)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroup.Delete: {0}", e.Message);
                // SqlException.Class of 20 or higher is a SQL Server severity for fatal errors
                // that close the connection, so it is reported as a lost connection; lower
                // severities report a plain delete failure.
                if (e.Class < 20)
                    throw new VelocityException("Failed to delete master door group.");
                else
                    throw new VelocityException("Connection to Velocity database lost.");
            }
            catch (Exception e)
            {                
                // Any other exception, including those rethrown by the helper methods, is logged
                // with its stack and source and rewrapped with its message.
                UtilityFunctions.LogError("An Exception has occurred in MasterDoorGroup.Delete: {0}", e.Message);
                UtilityFunctions.LogError("MasterDoorGroup.Delete Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("MasterDoorGroup.Delete Exception Source: {0}", e.Source);
                throw new VelocityException("Exception has occurred while deleting master door group: " + e.Message);
            }
            finally
            {
                if (bComponentGranted)
                {
                    MasterDoorGroupSupport.ReleaseLocks(_DoorFunctions, _MasterDoorGroupID, _MasterDoorGroupName);
                    _DoorFunctions.ReleaseComponent((int)ComponentTypes.CompTypeMasterDoorGroup, _MasterDoorGroupID, "");
                }
                
                // The connection is returned on every path; cn is null only when GetConnection
                // itself failed.
                _DoorFunctions.ReleaseConnection(cn);
            }
        }

        /// <summary>
        /// Saves name, flags and the door group list. Order: permission, before zones, name
        /// validation, lazy load, change detection with a short path, slot and zone checks on the
        /// rebuilt after zones, conflict and index checks plus locks for stored groups, then the
        /// row and link write, the zone write, ending the batches, change logging, event message
        /// and CleanUp. A failed write returns the failed result; validation failures surface as
        /// DoorGroupValidationException.
        /// </summary>
        public IDoorGroupResult Update()
        {
            if (!_Security.CanSave)
                throw new VelocityPermissionDeniedException("Access denied: Operator does not have permission to save master door groups.", 11008);

            // Tracks only the locks from ObtainLocks; Update does not take the group lock that
            // Delete takes through LockMasterDoorGroup.
            bool bMDGLocked = false;            
            string sDoorGroupList = "";
            ISQLConnect cn = null;

            try
            {
                cn = _DoorFunctions.GetConnection();
                SqlCommand command = cn.Connection.CreateCommand();
                // Before zones are read once per object; CleanUp rereads them after a save so the
                // next Update compares against the saved state.
                if (!_BeforeMAZInit)
                {
                    this.BuildBeforeMasterAccessZone(command);
                }
                ResetResults();
                UtilityFunctions.LogInfo("Validating Master Door Group '{0}' name......", _MasterDoorGroupName);
                // An empty or overlong name sets FailMessage and returns the failed result, while
                // a duplicate name throws.
                if (!ValidateMasterDoorGroupName(command))
                    return this._ModifyResult;
                UtilityFunctions.LogInfo("Master Door Group Name '{0}' valid!", _MasterDoorGroupName);
                // For a stored group the lists must be loaded before building the ID list;
                // otherwise an untouched list would be empty, BuildDoorGroupList would give -1 and
                // SetMasterDoorGroupData would delete all links.
                if (!_IsNew && !_CollectionInit)
                    InitializeDoorGroupCollection();
                // Comma-joined IDs, or -1 for an empty list, later placed into the access zone
                // query.
                sDoorGroupList = BuildDoorGroupList();


                /** For Update MasterDoorGroup, if the MasterDoorGroupis not changed, direct update and return. **/
                if (!_IsNew && !MasterDoorGroupChanged(command))
                {
                    // Short path: only the row is rewritten; no zone checks, locks or transactions
                    // happen, and CleanUp is not called, so the lists stay as loaded.
                    this.UpdateMasterDoorGroup(command);
                    //Log Modified master door group in velocity event viewer
                    _DoorFunctions.VelocityClient.SendMessage("Modified", "Master Door Group", _MasterDoorGroupID.ToString(), _MasterDoorGroupName, 1173);
                    _ModifyResult.SuccessMessage = "Master Door Droup ID=[" + _MasterDoorGroupID.ToString() + "] '" + _MasterDoorGroupName + "' has been saved.";
                    _ModifyResult.Success = true;
                    return this._ModifyResult;
                }


                //Need to change things, so check for the following
                CheckSAZSlotAvailability(command);

                // Cleared before rebuilding so a repeated Update on the same object does not
                // append a second set of after zones.
                this._AfterMAZ.Clear();
                BuildAfterMasterAccessZone(command, sDoorGroupList);
                
                // Uses the after zones built just above, so it must follow
                // BuildAfterMasterAccessZone.
                CheckZoneAvailability(command);
                // These checks and locks are keyed on the stored group ID, so a new group with ID
                // -1 skips them.
                if (!_IsNew)
                {
                    CheckConflictingDoorGroups(command);
                    CheckFGIndexSlotAvailability(command);

                    //Obtain locks for credentials and function groups that are affected due to modifying MasterDoorGroup.                    
                    if (!MasterDoorGroupSupport.ObtainLocks(_DoorFunctions, _MasterDoorGroupID, _MasterDoorGroupName))
                    {
                        this._ModifyResult.FailMessage = "Failed to obtain locks for credentials and function groups associated with master door group.";
                        this._ModifyResult.Success = false;
                        return this._ModifyResult;
                    }
                    // Set only after the locks were granted, so the finally block releases only
                    // what was obtained.
                    bMDGLocked = true;

                }

                UtilityFunctions.LogInfo("Master Door Group '{0}' validation complete.", _MasterDoorGroupName);

                // The row write comes first: for a new group it assigns _MasterDoorGroupID, which
                // the link rows and zone writes use.
                if (!this.SetMasterDoorGroupData(command))
                    return this._ModifyResult;

                // A false return carries the FailMessage set inside the helper.
                if (!this.SetMasterAccessZoneData(command))
                    return this._ModifyResult;


                List<int> MDGTransactions = MasterDoorGroupSupport.OptimizeTransactions(_DoorFunctions);
                _DoorFunctions.EndTransactionBatch(MDGTransactions);

                // LogDoorGroupChanges must run before CleanUp, since CleanUp reloads the snapshot
                // and the differences would disappear.
                _DoorFunctions.EndTransactionBatch(_Transactions);
                LogDoorGroupChanges();
                if (_IsNew)
                {
                    //Log New master door group in velocity event viewer
                    _DoorFunctions.VelocityClient.SendMessage("Added", "Master Door Group", _MasterDoorGroupID.ToString(), _MasterDoorGroupName, 1172);
                }
                else
                {
                    //Log Modified master door group in velocity event viewer
                    _DoorFunctions.VelocityClient.SendMessage("Modified", "Master Door Group", _MasterDoorGroupID.ToString(), _MasterDoorGroupName, 1173);
                }
                // Marks the object saved and reloads door groups and before zones, so the next
                // Update compares against what was just written.
                CleanUp(command);
                _ModifyResult.Success = true;
                _ModifyResult.SuccessMessage = "Master Door Droup ID=[" + _MasterDoorGroupID.ToString() + "] '" + _MasterDoorGroupName + "' has been saved.";
                return this._ModifyResult;
                
            }
            catch (SqlException se)
            {
                // Same severity split as in Delete: Class 20 or above is reported as a lost
                // connection.
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroup.Update: {0}", se.Message);
                if (se.Class < 20)
                    throw new VelocityException("Failed to update master door group.");
                else
                    throw new VelocityException("Connection to Velocity database lost.");
            }
            catch (DoorGroupValidationException dex)
            {
                // Validation failures pass through so callers keep their codes; the generic catch
                // below would otherwise wrap them.
                throw dex;
            }
            catch (Exception e)
            {
                // Other exceptions are rewrapped as VelocityException carrying the original
                // message.
                throw new VelocityException("An error has occurred on Update: " + e.Message);
            }
            finally
            {
                // Locks are released on every exit after they were granted, including the success
                // path.
                if (bMDGLocked)
                {
                    MasterDoorGroupSupport.ReleaseLocks(_DoorFunctions, _MasterDoorGroupID, _MasterDoorGroupName);
                }
                _DoorFunctions.ReleaseConnection(cn);
            }
        }

        /// <summary>
        /// Writes name, Tag and Alert through SL_MDG_UpdateMasterDoorGroup without touching links
        /// or zones; only Update's short path calls it. Failures are logged and rethrown as a plain
        /// Exception, which Update turns into a VelocityException.
        /// </summary>
        private void UpdateMasterDoorGroup(SqlCommand command)
        {
            try
            {
                UtilityFunctions.LogInfo("Updating Master Door Group ID [{0}]......", _MasterDoorGroupID);
                command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                command.Parameters.AddWithValue("@MDGname", _MasterDoorGroupName);
                command.Parameters.AddWithValue("@tag", _Tag);
                command.Parameters.AddWithValue("@alert", _Alert);
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.CommandText = "SL_MDG_UpdateMasterDoorGroup";
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                UtilityFunctions.LogInfo("Master Door Group ID [{0}] has been updated.", _MasterDoorGroupID);
            }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in UpdateMasterDoorGroup: {0}", e.Message);
                UtilityFunctions.LogError("UpdateMasterDoorGroup Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("UpdateMasterDoorGroup Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred while updating Master Door Group: " + e.Message);                
            }
        }
        /// <summary>
        /// Inserts or updates the row, then replaces the link rows: every stored link for the ID is
        /// deleted and one is created per entry in _DoorGroups. Example: links {1,2} with edited
        /// list {2,3} become links {2,3}. Errors are logged, recorded in FailMessage and reported
        /// as false instead of thrown.
        /// </summary>
        private bool SetMasterDoorGroupData(SqlCommand command)
        {
            try
            {
                UtilityFunctions.LogInfo("Saving Master Door Group '{0}'......", _MasterDoorGroupName);
                if (this._IsNew)
                {
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.CommandText = "SL_MDG_CreateMasterDoorGroup";
                    command.Parameters.AddWithValue("@MDGname", _MasterDoorGroupName);
                    command.Parameters.AddWithValue("@tag", _Tag);
                    command.Parameters.AddWithValue("@alert", _Alert);
                    // @MDGID is an output parameter; its value after execution becomes the new ID.
                    // If it comes back empty, int.Parse fails and the method returns false.
                    command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID).Direction = System.Data.ParameterDirection.Output;
                    command.ExecuteNonQuery();
                    this._MasterDoorGroupID = int.Parse(command.Parameters["@MDGID"].Value.ToString());
                    command.Parameters.Clear();
                    UtilityFunctions.LogInfo("Master Door Group [ID={0}] '{1}' has been added.", _MasterDoorGroupID, _MasterDoorGroupName);
                }
                else
                {
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.CommandText = "SL_MDG_UpdateMasterDoorGroup";
                    command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                    command.Parameters.AddWithValue("@MDGname", this._MasterDoorGroupName);
                    command.Parameters.AddWithValue("@tag", this._Tag);
                    command.Parameters.AddWithValue("@alert", this._Alert);
                    command.ExecuteNonQuery();
                    command.Parameters.Clear();
                    UtilityFunctions.LogInfo("Master Door Group [ID={0}] '{1}' has been updated.", _MasterDoorGroupID, _MasterDoorGroupName);
                }
                // Both branches above cleared Parameters, so this plain text command runs with
                // none attached.
                command.CommandType = System.Data.CommandType.Text;
                command.CommandText = "DELETE FROM MasterDoorGroupsToDoorGroups WHERE MasterDoorGroupID = " + this._MasterDoorGroupID.ToString();
                command.ExecuteNonQuery();

                // One procedure call per door group; an empty edited list leaves the group with no
                // links.
                for (int i = 0; i < this._DoorGroups.Count; i++)
                {
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.CommandText = "SL_MDG_CreateMDGToDG";
                    command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                    command.Parameters.AddWithValue("@DGID", this._DoorGroups[i].DoorGroupID);
                    command.ExecuteNonQuery();
                    command.Parameters.Clear();
                }

                UtilityFunctions.LogInfo("Door Groups for Master Door Group [ID={0}] '{1}' have been updated.", _MasterDoorGroupID, _MasterDoorGroupName);


                return true;
            }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in SetMasterDoorGroupData: {0}", e.Message);
                UtilityFunctions.LogError("SetMasterDoorGroupData Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("SetMasterDoorGroupData Exception Source: {0}", e.Source);
                this._ModifyResult.FailMessage = "An Exception has occurred while saving door groups for master door group: " + e.Message;
                this._ModifyResult.Success = false;
                return false;
            }
        }
        /// <summary>
        /// Reconciles after zones with stored ones. An unchanged match reuses the stored ID and
        /// index; otherwise an existing zone with the same content is linked, or this group's old
        /// zone on the same controller is modified when no other group uses it, or a new zone is
        /// created. A second pass unlinks before zones no longer used, queues removals and deletes
        /// orphaned zones. Exceptions become a false result with FailMessage.
        /// </summary>
        private bool SetMasterAccessZoneData(SqlCommand command)
        {
            // A length of -1 or 0 for a side makes every loop over that side run zero times.
            int iOriginalLength = -1, iCurrentLength = -1, iIndex = 0,iMasterAccessZoneID = -1, iMasterAccessZoneIndex = -1;
            bool bFound = false;
            if (this._OriginalDoorGroups.Count > 0 || this._BeforeMAZ.Count > 0)
                iOriginalLength = this._BeforeMAZ.Count;            
            if (this._DoorGroups.Count > 0 || this._AfterMAZ.Count > 0)
                iCurrentLength = this._AfterMAZ.Count;            
            
            try
            {
                UtilityFunctions.LogInfo("Saving Master Access Zones for Master Door Group [ID={0}] '{1}'......", _MasterDoorGroupID, _MasterDoorGroupName);

                /** (New and Changed) If the AfterMasterAccessZone is not found in the BeforeMasterAccessZone, we need to add the AfterMasterAccessZone into the database. **/
                for (int i = 0; i < iCurrentLength; i++)
                {
                    iIndex = 0;
                    command.CommandText = "SL_FetchControllerName";
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@ControllerID", this._AfterMAZ[i].ControllerID);
                    // ExecuteScalar fetches the controller name only for this log line; it runs
                    // once per after zone.
                    UtilityFunctions.LogInfo("Downloading master access zone and credentials/function groups to Controller '{0}'......", command.ExecuteScalar());
                    command.Parameters.Clear();

                    MasterAccessZone OriginalMasterAccessZone = null;
                    for (int j = 0; j < iOriginalLength; j++)
	                {
                        OriginalMasterAccessZone = this._BeforeMAZ[j];
                        // A before zone counts as the same when CompareSAZ matches and Tag, Alert
                        // and ControllerID are equal. iIndex stays below iOriginalLength only on
                        // such a hit, and OriginalMasterAccessZone then holds the match.
                        if (MasterDoorGroupSupport.CompareSAZ(OriginalMasterAccessZone, this._AfterMAZ[i]) && OriginalMasterAccessZone.Tag == this._AfterMAZ[i].Tag && OriginalMasterAccessZone.Alert == this._AfterMAZ[i].Alert && OriginalMasterAccessZone.ControllerID == this._AfterMAZ[i].ControllerID)
			                break;
                        iIndex++;
	                }
                    /** (Old) No change to MasterAccessZone * save MAZZoneID to @ __MAZIDArrayAfter[i] and continue for next MasterAccessZone**/
                    if (iIndex < iOriginalLength)
                    {
                        // Unchanged zone: the entry takes the stored ID and index, and nothing is
                        // written or downloaded.
                        this._AfterMAZ[i].MasterAccessZoneID = OriginalMasterAccessZone.MasterAccessZoneID;
                        this._AfterMAZ[i].MasterAccessZoneIndex = OriginalMasterAccessZone.MasterAccessZoneIndex;
                        UtilityFunctions.LogInfo("No need to change Master Access Zone ID - {0}", OriginalMasterAccessZone.MasterAccessZoneID);
                        continue;                   
                    }
                    
                    /** (New, Changed)Else change happens **/
                    else
                    {
                        /** (New) MasterAccessZone is not found in the database, find a new match MasterAccessZone * if there is a match exists, save master access zone ID to @ __MAZIDArrayAfter[i]. **/
                        if (MasterDoorGroupSupport.FindMatchMasterAccessZone(_DoorFunctions, this._AfterMAZ[i], ref iMasterAccessZoneID, ref iMasterAccessZoneIndex))
                        {
                            // Another zone with the same content already exists: this group is
                            // linked to it and, for a stored group, credentials and function
                            // groups are pointed at it. No download is queued since that zone does
                            // not change.
                            this._AfterMAZ[i].MasterAccessZoneID = iMasterAccessZoneID;
                            this._AfterMAZ[i].MasterAccessZoneIndex = iMasterAccessZoneIndex;
                            MasterDoorGroupSupport.CreateMasterDoorGroupsToMAZs(_DoorFunctions, _MasterDoorGroupID, this._AfterMAZ[i].MasterAccessZoneID);
                            if (!this._IsNew)
                                this.UpdateCredentialAndFunctionGroup(command, _AfterMAZ[i]);
                            continue;
                        }
                        /** (Changed) Else MasterAccessZone * check to see if MAZZoneID is referenced by other Master Door Groups **/

                        else
                        {
                            // Searches this group's before zones on the same controller; bFound is
                            // set by the first one no other group references, and
                            // OriginalMasterAccessZone then points at it.
                            bFound = false;
                            
                            for (int x = 0; x < iOriginalLength; x++)
                            {
                                OriginalMasterAccessZone = this._BeforeMAZ[x];
                                if (OriginalMasterAccessZone.ControllerID == this._AfterMAZ[i].ControllerID)
                                {
                                    command.CommandType = System.Data.CommandType.StoredProcedure;
                                    command.CommandText = "SL_MDG_FetchMAZusedbyOtherMDG";
                                    command.Parameters.AddWithValue("@MAZID", OriginalMasterAccessZone.MasterAccessZoneID);
                                    command.Parameters.AddWithValue("@MDGID",  this._MasterDoorGroupID);
                                    // Any row means another group still uses that zone, so it
                                    // cannot be changed in place.
                                    SqlDataReader reader = command.ExecuteReader();
                                    command.Parameters.Clear();
                                    if (!reader.HasRows)
                                    {
                                        bFound = true;
                                        reader.Close();
                                        break;
                                    }
                                    reader.Close();
                                }
                            }
                            /** (Changed) If referenced by none other than this.MasterDoorGroup * Modify the exsisting MasterAccessZone * return the MasterAccessZone **/
                            if (bFound)
                            {
                                // The zone keeps its ID and index, so no link row or credential
                                // update is made here; only the changed zone content is
                                // downloaded.
                                UtilityFunctions.LogInfo("Modify existing Master Access Zone - {0}", OriginalMasterAccessZone.MasterAccessZoneID);
                                MasterDoorGroupSupport.ChangeControllerMasterAccessZones(_DoorFunctions, OriginalMasterAccessZone.MasterAccessZoneID, _AfterMAZ[i]);
                                this._AfterMAZ[i].MasterAccessZoneID = OriginalMasterAccessZone.MasterAccessZoneID;
                                this._AfterMAZ[i].MasterAccessZoneIndex = OriginalMasterAccessZone.MasterAccessZoneIndex;
                                this.DownloadMasterAccessZone(this._AfterMAZ[i].ControllerID, this._AfterMAZ[i].MasterAccessZoneID);
                            }

                            /** (Changed) Otherwise create a new MasterAccessZone * return the MasterAccessZone **/
                            else
                            {
                                // CreateMasterAccessZone returns the new ID and sets the index
                                // through ref. Only a positive ID gets a link row and, for a
                                // stored group, credential and function group updates.
                                iMasterAccessZoneID = MasterDoorGroupSupport.CreateMasterAccessZone(_DoorFunctions, _AfterMAZ[i], ref iMasterAccessZoneIndex);
                                this._AfterMAZ[i].MasterAccessZoneID = iMasterAccessZoneID;
                                this._AfterMAZ[i].MasterAccessZoneIndex = iMasterAccessZoneIndex;                                                              
                                this.DownloadMasterAccessZone(this._AfterMAZ[i].ControllerID, this._AfterMAZ[i].MasterAccessZoneID);

                                if (iMasterAccessZoneID > 0)
                                {
                                    UtilityFunctions.LogInfo("Created new Master Access Zone - {0}", iMasterAccessZoneID);
                                    MasterDoorGroupSupport.CreateMasterDoorGroupsToMAZs(_DoorFunctions, this._MasterDoorGroupID, this._AfterMAZ[i].MasterAccessZoneID);

                                    if (!this._IsNew)
                                        this.UpdateCredentialAndFunctionGroup(command, _AfterMAZ[i]);
                                }
                            }                            
                        }
                        continue;
                    }
                }
 
                /** (Changed) If there is a changed OriginalMasterAccessZone that not exists in the new CurrentMasterAccessZone * delete MasterDoorGroupsToMAZs **/
                /** (Changed) parameter @__MDGID, and Master Access Zone ID **/
                for (int i = 0; i < iOriginalLength; i++)
                {
                    // Second pass: a before zone whose ID no after zone now carries was left. It
                    // runs after the first pass because only then do the after zones hold their
                    // final IDs, and a zone modified in place keeps its ID and never reaches this
                    // branch.
                    iIndex = 0;                    
                    for (int j = 0; j < iCurrentLength; j++)
	                {
		                if (this._AfterMAZ[j].MasterAccessZoneID == this._BeforeMAZ[i].MasterAccessZoneID)
			                break;
                        iIndex++;
	                }
                    if (iIndex >= iCurrentLength)
                    {
                        // Unlinks the zone from this group; DeleteUserAndFuncG then queues
                        // removals only if the controller has no after zone at all.
                        MasterDoorGroupSupport.DeleteMasterDoorGroupsToMAZs(_DoorFunctions, _BeforeMAZ[i].MasterAccessZoneID, _MasterDoorGroupID);
                        this.DeleteUserAndFuncG(command, _BeforeMAZ[i]);

                        /** Check to see if the MasterAccessZone is referenced by other MasterDoorGroups
                         * If no * Delete the MasterAccessZone**/
                        command.CommandText = "SL_MDG_FetchMAZusedbyOtherMDG";
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@MAZID", this._BeforeMAZ[i].MasterAccessZoneID);
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        SqlDataReader reader = command.ExecuteReader();
                        bool bExist = reader.HasRows;
                        command.Parameters.Clear();
                        reader.Close();
                        
                        // The zone row is deleted and its removal downloaded only when no other
                        // group references it.
                        if (!bExist)
                        {
                            MasterDoorGroupSupport.DeleteMasterAccessZone(this._DoorFunctions, this._BeforeMAZ[i].MasterAccessZoneID);
                            this.DownloadMasterAccessZone(this._BeforeMAZ[i].ControllerID, this._BeforeMAZ[i].MasterAccessZoneID);
                        }
                    }
                }
                

                UtilityFunctions.LogInfo("Master Access Zones for Master Door Group [ID={0}] '{1}' saved.", _MasterDoorGroupID, _MasterDoorGroupName);
                return true;
            }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in SetMasterAccessZoneData: {0}", e.Message);
                UtilityFunctions.LogError("SetMasterAccessZoneData Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("SetMasterAccessZoneData Exception Source: {0}", e.Source);
                this._ModifyResult.FailMessage = "An Exception has occurred while saving master access zones for master door group: " + e.Message;
                this._ModifyResult.Success = false;
                return false;
            }
        }

        #region Cleaup
        /// <summary>
        /// Called at the start of Update and Delete; it leaves the door group and zone lists alone.
        /// </summary>
        private void ResetResults()
        {
            this._Transactions.Clear();
            this._ModifyResult.Success = false;
            this._ModifyResult.SuccessMessage = "";
            this._ModifyResult.FailMessage = "";
        }
        /// <summary>
        /// After a successful save, empties all working lists and reloads both door group lists and
        /// the before zones through the command Update still holds, so the object matches the
        /// database.
        /// </summary>
        private void CleanUp(SqlCommand command)
        {
            this._IsNew = false;
            this._Transactions.Clear();
            this._OriginalDoorGroups.Clear();
            this._DoorGroups.Clear();
            this._AfterMAZ.Clear();
            this._BeforeMAZ.Clear();

            /** Rebuild both lists. **/
            this.InitializeDoorGroupCollection();
            this.BuildBeforeMasterAccessZone(command);
        }
        /// <summary>
        /// Returns the object to the state of a newly constructed group: ID -1, empty name, flags
        /// false and lazy loading re-armed. _BeforeMAZInit stays true, so a later Update on this
        /// object does not reread before zones.
        /// </summary>
        private void DeleteCleanup()
        {
            this._IsNew = true;
            this._MasterDoorGroupName = "";
            this._MasterDoorGroupID = -1;
            this._Tag = false;
            this._Alert = false;

            this._CollectionInit = false;
            this._Transactions.Clear();
            this._OriginalDoorGroups.Clear();
            this._DoorGroups.Clear();
            this._AfterMAZ.Clear();
            this._BeforeMAZ.Clear();

        }
        #endregion


        #region Helper Methods

        /** Build comma separated door group id list, -1 if there are no door groups. **/
        private string BuildDoorGroupList()
        {
            // -1 keeps the IN list in BuildAfterMasterAccessZone non-empty; example: IDs 4 and 9
            // give "4,9".
            if (this._DoorGroups.Count == 0)
                return "-1";

            string[] sDoorGroupIDs = new string[this._DoorGroups.Count];
            for (int i = 0; i < this._DoorGroups.Count; i++)
            {
                sDoorGroupIDs[i] = this._DoorGroups[i].DoorGroupID.ToString();
            } 

            return String.Join(",", sDoorGroupIDs);
        }

        /// <summary>
        /// Checks the trimmed name for emptiness and a 64-character limit, returning false with
        /// FailMessage, then rejects names already used by another master door group or by any door
        /// group with DoorGroupValidationException code 13005. The queries compare and Update saves
        /// the untrimmed name.
        /// </summary>
        private bool ValidateMasterDoorGroupName(SqlCommand command)
        {

            if (this._MasterDoorGroupName.Trim().Equals("") || this._MasterDoorGroupName.Trim().Length > 64)
            {
                this._ModifyResult.FailMessage = "Please enter a name no more than 64 characters for this Door Group.";
                UtilityFunctions.LogInfo("Please enter a name no more than 64 characters for this Door Group.");
                return false;
            }
            try
            {

                StringBuilder sbCommandText = new StringBuilder();
                sbCommandText.AppendLine("SELECT [MasterDoorGroupName] FROM [MasterDoorGroups]");
                sbCommandText.Append("WHERE [MasterDoorGroupName] = @MDGName ");
                // Excluding the own ID lets a stored group keep its name; a new group passes -1.
                sbCommandText.AppendFormat("AND [MasterDoorGroupID] <> {0}", _MasterDoorGroupID);
                command.CommandType = System.Data.CommandType.Text;
                command.CommandText = sbCommandText.ToString();
                command.Parameters.AddWithValue("@MDGName", _MasterDoorGroupName);
                sbCommandText.Length = 0;

                object oExistingName = command.ExecuteScalar();
                command.Parameters.Clear();
                if (oExistingName != null)
                {
                    UtilityFunctions.LogWarn("The name: '{0}' is already in use. Please re-enter a unique name.", _MasterDoorGroupName);
                    throw new DoorGroupValidationException("The name: '" + this._MasterDoorGroupName + "' is already in use. Please re-enter a unique name.", 13005);
                } 

                // The builder was emptied by setting Length to 0 above, so it can be reused for
                // the door group query.
                sbCommandText.AppendLine("SELECT DoorGroupName FROM DoorGroups");
                sbCommandText.Append("WHERE DoorGroupName = @DGName");
                command.CommandType = System.Data.CommandType.Text;
                command.CommandText = sbCommandText.ToString();
                command.Parameters.AddWithValue("@DGName", _MasterDoorGroupName);
                oExistingName = command.ExecuteScalar();
                command.Parameters.Clear();
                if (oExistingName != null)
                {
                    UtilityFunctions.LogWarn("A Door Group is using this name. Please re-enter a unique name.");
                    throw new DoorGroupValidationException("A Door Group is using this name. Please re-enter a unique name.", 13005);
                }
                

                return true;
            }
            /**
             * This exception means we found a door group with the same name.
             * **/
            catch (DoorGroupValidationException dex) { throw dex; }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in ValidateMasterDoorGroupName: {0}", e.Message);
                UtilityFunctions.LogError("ValidateMasterDoorGroupName Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("ValidateMasterDoorGroupName Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred while validating Master Door Group name: " + e.Message);
            }              
        }
        /// <summary>
        /// Returns true when the list sizes differ, when any edited ID is missing from the
        /// snapshot, or when the group has door groups and the stored Tag or Alert differs from
        /// memory. With unique IDs, which AddDoorGroup keeps, equal sizes and all IDs found mean
        /// the same set. Example: stored Alert false, current true, no door groups: returns false.
        /// </summary>
        private bool MasterDoorGroupChanged(SqlCommand command)
        {
            UtilityFunctions.LogInfo("Detecting changes in Master Door Group [ID={0}] '{1}'......", _MasterDoorGroupID, _MasterDoorGroupName);
            if (this._DoorGroups.Count != this._OriginalDoorGroups.Count)
            {
                UtilityFunctions.LogInfo("Changes made to Master Door Group [ID={0}] '{1}'.", _MasterDoorGroupID, _MasterDoorGroupName);
                return true;
            }

            /** Get Alert and Tag information from database. **/
            bool bAlert = this._Alert, bTag = this._Tag;

            try
            {
                command.CommandText = "SL_MDG_FetchMasterDoorGroup";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                SqlDataReader reader = command.ExecuteReader();
                command.Parameters.Clear();
                // The flags default to the current values, so without a returned row they count as
                // unchanged; only the first row is read.
                while (reader.Read())
                {
                    /** Read the stored Alert and Tag columns. **/
                    bAlert = bool.Parse(reader["Alert"].ToString());
                    bTag = bool.Parse(reader["Tag"].ToString());
                    break;
                }
                reader.Close();

                /** Detect the changes in DoorGroup informaitons. **/
                bool blnFound = false;
                for (int i = 0; i < this._DoorGroups.Count; i++)
                {
                    blnFound = false;
                    for (int j = 0; j < this._OriginalDoorGroups.Count; j++)
                    {
                        
                        if (this._DoorGroups[i].DoorGroupID == this._OriginalDoorGroups[j].DoorGroupID)
                        {
                            blnFound = true;
                            break;                           
                        }
                    }
                    if (!blnFound)
                    {
                        UtilityFunctions.LogInfo("Changes made to Master Door Group [ID={0}] '{1}'.", _MasterDoorGroupID, _MasterDoorGroupName);
                        return true;
                    }
                }
                

                /** Detect the changes in Alert and Tag columns in MasterDoorGroup table. 
                  * 1) if any DoorGroup exists in this MasterDoorGroup or
                  * 2) if Alert and Tag columns in MasterDoorGroup table are changed * MasterDoorGroup data has been changed. **/
                if (this._DoorGroups.Count > 0)
                {
                    /** 1) if any DoorGroup exists in this MasterDoorGroup **/
                    if (bAlert != this._Alert || bTag != this._Tag)
                    {
                        /** 2) if Alert and Tag columns in MasterDoorGroup table are changed * MasterDoorGroup data has been changed. **/
                        UtilityFunctions.LogInfo("Changes made to Master Door Group [ID={0}] '{1}'.", _MasterDoorGroupID, _MasterDoorGroupName);
                        return true;
                    }
                }                
                UtilityFunctions.LogInfo("No changes made to Master Door Group [ID={0}] '{1}'.", _MasterDoorGroupID, _MasterDoorGroupName);
                return false;
            }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in MasterDoorGroupChanged: {0}", e.Message);
                UtilityFunctions.LogError("MasterDoorGroupChanged Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("MasterDoorGroupChanged Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred while trying to detect Master Door Group changes: " + e.Message);
            }
        }

        /// <summary>
        /// Sends the edited door group IDs as a comma string seeded with -1, for example "-1,4,9".
        /// Every returned row names a controller without a free slot and is logged; any row throws
        /// code 13010. Update ignores the true return and relies on the throw.
        /// </summary>
        private bool CheckSAZSlotAvailability(SqlCommand command)
        {
            /** 1) Error if any of the DoorGroups are on controllers which already have 8 standard access zones. **/
            try
            {
                UtilityFunctions.LogInfo("Checking for available standard access zone slots......");
                string sDoorGroupList = "-1";
                for (int i = 0; i < this._DoorGroups.Count; i++)
                {
                    sDoorGroupList += "," + this._DoorGroups[i].DoorGroupID.ToString();
                }

                command.CommandText = "SL_MDG_FetchDoorGroupsHavingMoreThan8SAZsInOneController";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DGList", sDoorGroupList);
                SqlDataReader reader = command.ExecuteReader();
                command.Parameters.Clear();
                int iCount = 0;

                while (reader.Read())
                {
                    UtilityFunctions.LogInfo("Controller '{0}' does not have any available standard access zone slots.", reader["Controller_name"]);
                    iCount++;
                }
                reader.Close();
                if (iCount > 0)
                {
                    UtilityFunctions.LogWarn("No available standard access zone slots.");
                    throw new DoorGroupValidationException("No available standard access zone slots.", 13010);
                }

                UtilityFunctions.LogInfo("Standard access zone slots available.");
                return true;
            }
            catch (DoorGroupValidationException dex) { throw dex; }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in CheckSAZSlotAvailability: {0}", e.Message);
                UtilityFunctions.LogError("CheckSAZSlotAvailability Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("CheckSAZSlotAvailability Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred while checking for available standard access zone slots: " + e.Message);
            }
        }
        /// <summary>
        /// Collects controllers that would need another zone and asks the database which door
        /// groups on them have none left. A controller is skipped when
        /// SL_MDG_ControllersMAZAvailability returns rows, when a zone with the same content
        /// exists, or when this group's first before zone on that controller is used by no other
        /// group and can be modified in place. Any remaining row throws code 13011.
        /// </summary>
        private bool CheckZoneAvailability(SqlCommand command)
        {
            int iOriginalLength = -1, iCurrentLength  = -1, iMasterAccessZoneID = -1, iMasterAccessZoneIndex = -1;
            // No after zones means nothing new is needed, so it returns true at once; no before
            // zones leaves iOriginalLength at -1 and the inner loop is skipped.
            if (this._BeforeMAZ.Count > 0)
                iOriginalLength = this._BeforeMAZ.Count;
            if (this._AfterMAZ.Count > 0)
                iCurrentLength = this._AfterMAZ.Count;
            else
                return true;


            /** 2) Error if any of the controllers do not have enough master access zones available. **/

            try
            {
                UtilityFunctions.LogInfo("Checking for available master access zones......");
                string strDGList = "-1";
                string strControllerList = "-1";
                bool bFound = false;
                for (int i = 0; i < this._DoorGroups.Count; i++)
                {
                    strDGList += "," + this._DoorGroups[i].DoorGroupID.ToString();
                }

                SqlDataReader reader = null;
                for (int i = 0; i < iCurrentLength; i++)
                {
                    command.CommandText = "SL_MDG_ControllersMAZAvailability";
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@ControllerID", this._AfterMAZ[i].ControllerID);
                    reader = command.ExecuteReader();
                    command.Parameters.Clear();
                    // Any returned row skips this controller for the shortage query.
                    if (reader.HasRows)
                    {
                        reader.Close();
                        continue;
                    }
                    else
                    {
                        reader.Close();
                    }
                    
                    // A zone with the same content can be shared, so this controller needs no
                    // extra zone.
                    if (MasterDoorGroupSupport.FindMatchMasterAccessZone(_DoorFunctions, this._AfterMAZ[i], ref iMasterAccessZoneID, ref iMasterAccessZoneIndex))
                        continue;


                    bFound = true;
                    // bFound starts true, so a controller where this group had no zone is always
                    // added to the list; one with a before zone is added only if another group
                    // uses that zone.
                    for (int j = 0; j < iOriginalLength; j++)
                    {
                        if (this._BeforeMAZ[j].ControllerID == this._AfterMAZ[i].ControllerID)
                        {
                            command.CommandText = "SL_MDG_FetchMAZusedbyOtherMDG";
                            command.CommandType = System.Data.CommandType.StoredProcedure;
                            command.Parameters.AddWithValue("@MAZID", this._BeforeMAZ[j].MasterAccessZoneID);
                            command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                            reader = command.ExecuteReader();
                            command.Parameters.Clear();
                            bFound = reader.HasRows;
                            reader.Close();                             
                            break;
                        }
                    }
                    if (!bFound)
                        continue;
                    strControllerList += "," + this._AfterMAZ[i].ControllerID.ToString();                    
                }
                // Only the -1 seed remains when no controller was collected.
                if (strControllerList.Equals("-1"))
                {
                    UtilityFunctions.LogInfo("Master access zones available.");
                    return true;
                }

                int iCount = 0;
                command.CommandText = "SL_MDG_FetchDoorGroupsWhoseControllersRunOutOfMAZ";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DGList", strDGList);
                command.Parameters.AddWithValue("@ControllerList", strControllerList);
                reader = command.ExecuteReader();
                command.Parameters.Clear();
                while (reader.Read())
                {
                    UtilityFunctions.LogInfo("Door Group '{0}' using Controller '{1}' has no available master access zones.", reader["DoorGroupName"], reader["Controller_name"]);
                    iCount++;
                }
                reader.Close();
                if (iCount > 0)
                {
                    UtilityFunctions.LogWarn("No master access zones available.");
                    throw new DoorGroupValidationException("No master access zones available.", 13011);
                }
                UtilityFunctions.LogInfo("Master access zones available.");
                return true;
            }
            catch (DoorGroupValidationException dex) { throw dex; }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in CheckZoneAvailability: {0}", e.Message);
                UtilityFunctions.LogError("CheckZoneAvailability Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("CheckZoneAvailability Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred while checking for available master access zones: " + e.Message);
            }
        }
        /// <summary>
        /// Builds the -1-seeded door group ID list, fetches credential and function group conflicts
        /// for this group, and logs each with controller, function and category names. Throws code
        /// 13006 if any credential conflict exists, else 13008 for function group conflicts alone;
        /// returns false when there are no door groups or no conflicts.
        /// </summary>
        private bool CheckConflictingDoorGroups(SqlCommand command)
        {
            try
            {
                UtilityFunctions.LogInfo("Checking for door group conflicts......");
                string sButton = "-1";
                for (int i = 0; i < this._DoorGroups.Count; i++)
                {
                    sButton = sButton + "," + this._DoorGroups[i].DoorGroupID.ToString();
                }
                if (sButton.Equals("-1")) // No DoorGroups Means no conflicts
                {
                    UtilityFunctions.LogInfo("No door group conflicts found.");
                    return false;
                }

                command.CommandText = "kek_FetchConflictingCredentialsControllersforMDG";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MasterDoorGroupId", this._MasterDoorGroupID);
                command.Parameters.AddWithValue("@DGList", sButton);
                SqlDataReader reader = command.ExecuteReader();
                // HasRows is captured before reading. Rows are copied into a list because the
                // reader must close before the same connection runs the per-conflict lookups.
                bool AreCredConflicts = reader.HasRows;
                command.Parameters.Clear();


                List<CredentialConflict> ConflictList = new List<CredentialConflict>();

                while (reader.Read())
                {
                    
                    CredentialConflict cc = new CredentialConflict();
                    cc.ControllerID = int.Parse(reader["ControllerID"].ToString());
                    cc.CredentialID = int.Parse(reader["CredentialID"].ToString());
                    cc.FunctionIndex = int.Parse(reader["Function"].ToString());
                    cc.DoorGroupName = reader["DoorGroupName"].ToString();
                    ConflictList.Add(cc);
                }
                reader.Close();

                string sController = "";
                string sFunction = "";
                string sCategory = "";
                for (int i = 0; i < ConflictList.Count; i++)
                {
                    sController = "";
                    sFunction = "";
                    sCategory = "";
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    command.CommandText = "sp_FetchController";
                    command.Parameters.AddWithValue("@ControllerID", ConflictList[i].ControllerID);
                    reader = command.ExecuteReader();
                    command.Parameters.Clear();
                    while (reader.Read())
                    {
                        sController = reader["Controller_name"].ToString();
                    }
                    reader.Close();
                    
                    command.CommandType = System.Data.CommandType.Text;
                    // With no matching function row, sFunction and sCategory keep the empty values
                    // set at the loop start; with several rows the last one wins.
                    command.CommandText = "SELECT * FROM view_hostuserfunctions WHERE FunctionIndex = " + ConflictList[i].FunctionIndex;
                    reader = command.ExecuteReader();
                    while (reader.Read())
                    {
                        if (reader["CustomizedFunctionName"].ToString().Trim().Equals(""))
                            sFunction = reader["FunctionName"].ToString();
                        else
                            sFunction = reader["CustomizedFunctionName"].ToString();

                        if (reader["CustomizedFunctionCategoryName"].ToString().Trim().Equals(""))
                            sCategory = reader["FunctionCategoryName"].ToString();
                        else
                            sCategory = reader["CustomizedFunctionCategoryName"].ToString();
                    }
                    reader.Close();
                    
                    UtilityFunctions.LogWarn("Door Group '{0}' has Credential ID [{1}] in Controller [{2}] '{3}' has conflicts for Function '{4}' (Function Category = '{5}').", ConflictList[i].DoorGroupName, ConflictList[i].CredentialID, ConflictList[i].ControllerID, sController, sFunction, sCategory);
                }


                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.CommandText = "kek_FetchConflictingFunctionGroupControllersforMDG";
                command.Parameters.AddWithValue("@MasterDoorGroupId", this._MasterDoorGroupID);
                command.Parameters.AddWithValue("@DGList", sButton);
                reader = command.ExecuteReader();
                command.Parameters.Clear();
                // Captured before the loop, since reading consumes the rows that the final
                // decision depends on.
                bool AreFGConflicts = reader.HasRows;
                while (reader.Read())
                {
                    sFunction = "";
                    sCategory = "";
                    if (reader["CustomizedFunctionName"].ToString().Trim().Equals(""))
                        sFunction = reader["FunctionName"].ToString();
                    else
                        sFunction = reader["CustomizedFunctionName"].ToString();

                    if (reader["CustomizedFunctionCategoryName"].ToString().Trim().Equals(""))
                        sCategory = reader["FunctionCategoryName"].ToString();
                    else
                        sCategory = reader["CustomizedFunctionCategoryName"].ToString();
                    UtilityFunctions.LogWarn("Door Group '{0}' Conflict in Controller '{1}' with Function '{2}' (Function Category = '{3}') in Function Group '{4}' (Extension = {5}).", reader["DoorGroupName"], reader["Controller_name"], sFunction, sCategory, reader["FunctionGroupName"], reader["Extension"]);
                }

                reader.Close();

                // Credential conflicts take precedence: when both kinds exist, only code 13006 is
                // thrown.
                if (!AreCredConflicts && !AreFGConflicts)
                {
                    UtilityFunctions.LogInfo("No controller conflicts found for credentials and function groups.");
                    return false;
                }
                else if (AreCredConflicts)
                    throw new DoorGroupValidationException("Credential conflicts found for master door group '" + this._MasterDoorGroupName + "'.", 13006);
                else throw new DoorGroupValidationException("Function Group conflicts found for master door group '" + this._MasterDoorGroupName + "'.", 13008);
            }
            catch (DoorGroupValidationException dex) { throw dex; }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in CheckConflictingDoorGroups: {0}", e.Message);
                UtilityFunctions.LogError("CheckConflictingDoorGroups Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("CheckConflictingDoorGroups Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred while checking for Door Group conflicts: " + e.Message);
            }
        }
        /// <summary>
        /// Finds after zones on controllers where this group had no before zone and checks that
        /// each has function group index room for all of this group's function groups. Returns true
        /// early when there are no new controllers or no function groups; a shortage throws code
        /// 13007.
        /// </summary>
        private bool CheckFGIndexSlotAvailability(SqlCommand command)
        {
            int iOriginalLength = -1, iCurrentLength = -1;
            if (this._OriginalDoorGroups.Count > 0 || this._BeforeMAZ.Count > 0)
                iOriginalLength = this._BeforeMAZ.Count;
            if (this._DoorGroups.Count > 0 || this._AfterMAZ.Count > 0)
                iCurrentLength = this._AfterMAZ.Count;


            /** 2) Error if any of the controllers do not have enough function group indices available. **/

            try
            {
                UtilityFunctions.LogInfo("Checking for function group index slot availability......");
                command.CommandText = "SL_MDG_FetchMasterDoorGroupFunctionGroups";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                // @MDGIDList receives only this group's single ID.
                command.Parameters.AddWithValue("@MDGIDList", this._MasterDoorGroupID);
                SqlDataReader reader = command.ExecuteReader();
                command.Parameters.Clear();

                List<string> FunctionGroups = new List<string>();
                
                while (reader.Read())
                {
                    FunctionGroups.Add(reader["FunctiongroupID"].ToString());
                }
                reader.Close();


                int index = 0;
                List<string> Controllers = new List<string>();
                // An after controller is new when the inner loop finds no before zone on it,
                // leaving index at iOriginalLength or above.
                for (int i = 0; i < iCurrentLength; i++)
                {
                    index = 0;
                    for (int j = 0; j < iOriginalLength; j++)
                    {
                        if (this._AfterMAZ[i].ControllerID == this._BeforeMAZ[j].ControllerID)
                        {
                            break;
                        }
                        index++;
                    }
                    if (index >= iOriginalLength)
                        Controllers.Add(this._AfterMAZ[i].ControllerID.ToString());
                    
                }

                if (Controllers.Count == 0)
                {
                    UtilityFunctions.LogInfo("No new controllers added for Master Door Group '{0}': Function Group Index Slot available.", this._MasterDoorGroupName);
                    return true;
                }
                if (FunctionGroups.Count == 0)
                {
                    UtilityFunctions.LogInfo("No Function Groups referencing Master Door Group '{0}': Function Group Index Slot available.", this._MasterDoorGroupName);
                    return true;
                }


                string[] arrFunctionGroup = FunctionGroups.ToArray();
                string[] arrController = Controllers.ToArray();
                int CountOriginalFunctionGroups = 0;
                int CountFunctionGroups = 0;
                for (int x = 0; x < arrController.Length; x++)
                {
                    command.CommandText = "SELECT Count(*) FROM FunctionGroupIDtoFGIndex WHERE ControllerID = " + arrController[x];
                    command.CommandType = System.Data.CommandType.Text;
                    CountOriginalFunctionGroups = int.Parse(command.ExecuteScalar().ToString());

                    command.CommandText = "SELECT Count(*) FROM FunctionGroupIDtoFGIndex WHERE ControllerID = " + arrController[x] + " AND FunctionGroupId in (" + String.Join(",", arrFunctionGroup) +")";
                    command.CommandType = System.Data.CommandType.Text;
                    CountFunctionGroups = int.Parse(command.ExecuteScalar().ToString());

                    // Free slots are 255 minus the controller's mapping rows; needed slots are the
                    // function group count plus one, minus those already mapped there. Example:
                    // 250 used, 4 function groups with 1 mapped gives 5 free against 4 needed,
                    // which passes; 252 used gives 3 free and throws.
                    if (255 - CountOriginalFunctionGroups < (arrFunctionGroup.Length + 1 - CountFunctionGroups))
                    {
                        UtilityFunctions.LogWarn("Controller ID [{0}] does not have enough Function Group Index slots available for all the Function Groups (id: {1}) that this master door group references.", arrController[x], String.Join(",", arrFunctionGroup));
                        throw new DoorGroupValidationException("Controller ID=" + arrController[x] + " does not have enough Function Group Index slots available for all the Function Groups (id:" + String.Join(",", arrFunctionGroup) + ") that this master door group references.", 13007);
                    }
                }
                UtilityFunctions.LogInfo("Function Group Index Slot available for Master Door Group '{0}'.", this._MasterDoorGroupName);
                return true;

            }
            catch (DoorGroupValidationException dex) { throw dex; }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in CheckFGIndexSlotAvailability: {0}", e.Message);
                UtilityFunctions.LogError("CheckFGIndexSlotAvailability Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("CheckFGIndexSlotAvailability Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred while checking for function group index slot availability: " + e.Message);
            }
        }

        /// <summary>
        /// Appends one MasterAccessZone per row of SL_MDG_FetchMasterDoorGroupMAZs without clearing
        /// the list first, so callers that reread clear it beforehand, as CleanUp does. The init
        /// flag is set even when no rows come back, so an empty result is not queried again.
        /// </summary>
        private void BuildBeforeMasterAccessZone(SqlCommand command)
        {
            try
            {
                command.CommandText = "SL_MDG_FetchMasterDoorGroupMAZs";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                SqlDataReader reader = command.ExecuteReader();
                command.Parameters.Clear();
                this._BeforeMAZInit = true;
                if (!reader.HasRows)
                {
                    reader.Close();
                    UtilityFunctions.LogInfo("Master Door Group '{0}' has no access zones.", _MasterDoorGroupName);
                    return;
                }

                while (reader.Read())
                {
                    MasterAccessZone oMasterAccessZone = new MasterAccessZone();
                    oMasterAccessZone.ControllerID = int.Parse(reader["ControllerID"].ToString());
                    // The zone ID comes from the ControllerMasterAccessZoneID column.
                    oMasterAccessZone.MasterAccessZoneID = int.Parse(reader["ControllerMasterAccessZoneID"].ToString());
                    oMasterAccessZone.MasterAccessZoneIndex = int.Parse(reader["MasterAccessZoneIndex"].ToString());
                    oMasterAccessZone.Tag = bool.Parse(reader["Tag"].ToString());
                    oMasterAccessZone.Alert = bool.Parse(reader["Alert"].ToString());
                    oMasterAccessZone.SAZ1 = short.Parse(reader["SAZ1"].ToString());
                    oMasterAccessZone.SAZ2 = short.Parse(reader["SAZ2"].ToString());
                    oMasterAccessZone.SAZ3 = short.Parse(reader["SAZ3"].ToString());
                    oMasterAccessZone.SAZ4 = short.Parse(reader["SAZ4"].ToString());
                    oMasterAccessZone.SAZ5 = short.Parse(reader["SAZ5"].ToString());
                    oMasterAccessZone.SAZ6 = short.Parse(reader["SAZ6"].ToString());
                    oMasterAccessZone.SAZ7 = short.Parse(reader["SAZ7"].ToString());
                    oMasterAccessZone.SAZ8 = short.Parse(reader["SAZ8"].ToString());
                    this._BeforeMAZ.Add(oMasterAccessZone);
                }
                reader.Close();                
            }

            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in BuildBeforeMasterAccessZone: {0}", e.Message);
                UtilityFunctions.LogError("BuildBeforeMasterAccessZone Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("BuildBeforeMasterAccessZone Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred in BuildBeforeMasterAccessZone: " + e.Message);
            }
        }
        /// <summary>
        /// Queries the access zones of the edited door groups and builds one MasterAccessZone per
        /// controller with ID and index 0, this group's Tag and Alert, and the zone indexes in SAZ1
        /// to SAZ8. Example: controller 5 with indexes 2 and 7 yields SAZ1=2, SAZ2=7, the rest 0.
        /// Returns with nothing added when no rows match.
        /// </summary>
        private void BuildAfterMasterAccessZone(SqlCommand command, string sDoorGroupList)
        {
            bool bAlert = this._Alert;
            bool bTag = this._Tag;
            try
            {
                UtilityFunctions.LogInfo("Setting AfterMasterAccessZone array for Master Door Group ID [{0}]......", _MasterDoorGroupID);
                StringBuilder command_string = new StringBuilder();
                command_string.AppendLine("Select ControllerID, ControllerStdAccesszones.AccessZoneID, AccessZoneIndex, DoorGroupID from");
                command_string.AppendLine("doorgroupstoaccesszones inner join ControllerStdAccesszones on");
                command_string.AppendLine("doorgroupstoaccesszones.AccessZoneID = ControllerStdAccesszones.AccessZoneid");
                // Ordering by controller makes each controller's rows arrive together, so iIndexID
                // counts 1, 2 and onward within one controller.
                command_string.AppendFormat("where doorgroupid in ({0}) order by controllerid, ControllerStdAccesszones.accesszoneindex", sDoorGroupList);
                command.CommandText = command_string.ToString();
                command.CommandType = System.Data.CommandType.Text;
                SqlDataReader reader = command.ExecuteReader();
                command.Parameters.Clear();
                if (!reader.HasRows)
                {
                    reader.Close();
                    return;
                }

                List<string> oProcessedControllers = new List<string>();
                string sControllerID = "";
                int iIndexID = 1;
                while (reader.Read())
                {
                    sControllerID = reader["ControllerID"].ToString();
                    if (!oProcessedControllers.Contains(sControllerID))
                    {
                        // A new controller restarts the slot counter at 1 and appends a fresh
                        // entry that the following SetSAZIndex calls fill.
                        iIndexID = 1;
                        MasterAccessZone oMasterAccessZone = new MasterAccessZone();
                        oMasterAccessZone.ControllerID = int.Parse(reader["ControllerID"].ToString());
                        oMasterAccessZone.MasterAccessZoneID = 0;
                        oMasterAccessZone.MasterAccessZoneIndex = 0;
                        oMasterAccessZone.Tag = bTag;
                        oMasterAccessZone.Alert = bAlert;
                        oMasterAccessZone.SAZ1 = 0;
                        oMasterAccessZone.SAZ2 = 0;
                        oMasterAccessZone.SAZ3 = 0;
                        oMasterAccessZone.SAZ4 = 0;
                        oMasterAccessZone.SAZ5 = 0;
                        oMasterAccessZone.SAZ6 = 0;
                        oMasterAccessZone.SAZ7 = 0;
                        oMasterAccessZone.SAZ8 = 0;
                        oProcessedControllers.Add(sControllerID);                      
                        this._AfterMAZ.Add(oMasterAccessZone);
                    }

                    // Always writes into the last appended entry, which belongs to the current
                    // controller because rows arrive grouped by controller.
                    this.SetSAZIndex(iIndexID, short.Parse(reader["AccessZoneIndex"].ToString()));
                    iIndexID++;
                }
                reader.Close();
                UtilityFunctions.LogInfo("AfterMasterAccessZone array set for Master Door Group ID [{0}].", _MasterDoorGroupID);
            }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in BuildAfterMasterAccessZone: {0}", e.Message);
                UtilityFunctions.LogError("BuildAfterMasterAccessZone Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("BuildAfterMasterAccessZone Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred in BuildAfterMasterAccessZone: " + e.Message);
            }
        }
        /// <summary>
        /// Stores the access zone index into slot 1 to 8 of the last after zone; any other slot
        /// number is ignored, so a ninth zone on one controller is not stored.
        /// </summary>
        private void SetSAZIndex(int iSAZIndex, short iAccessZoneIndex)
        {
            MasterAccessZone oAfterMAZ = this._AfterMAZ[this._AfterMAZ.Count - 1];
            
            if (iSAZIndex == 1)
            {
                oAfterMAZ.SAZ1 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 2)
            {
                oAfterMAZ.SAZ2 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 3)
            {
                oAfterMAZ.SAZ3 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 4)
            {
                oAfterMAZ.SAZ4 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 5)
            {
                oAfterMAZ.SAZ5 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 6)
            {
                oAfterMAZ.SAZ6 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 7)
            {
                oAfterMAZ.SAZ7 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 8)
            {
                oAfterMAZ.SAZ8 = iAccessZoneIndex;
            }

            this._AfterMAZ[this._AfterMAZ.Count - 1] = oAfterMAZ;
        }
      
        #endregion

        #region Download and associate credentials/function groups
        /// <summary>
        /// Begins a client transaction, records one MASTER_ACCESS_ZONE entry for the controller and
        /// zone ID, and keeps the transaction ID so Update or Delete ends it with the batch.
        /// </summary>
        private void DownloadMasterAccessZone(int iControllerId, int MAZId)
        {
            int iTransaction = _DoorFunctions.VelocityClient.BeginTransaction();
            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "MASTER_ACCESS_ZONE", MAZId);
	        _Transactions.Add(iTransaction);
            UtilityFunctions.LogInfo("Added command: MASTER_ACCESS_ZONE, Controller ID [{0}], MasterAccessZone ID [{1}]", iControllerId, MAZId);
        }

        /// <summary>
        /// Uses UPDATE when this group already had a before zone on the controller, moving
        /// credentials and function groups to the zone's index; otherwise ADD, which also adds
        /// credentials reached through function groups.
        /// </summary>
        private void UpdateCredentialAndFunctionGroup(SqlCommand command, MasterAccessZone oAfterMAZ)
        {
            UtilityFunctions.LogInfo("Beginning to update users and function groups for controller: {0}......", oAfterMAZ.ControllerID);

            int iIndex = 0;
            int iOriginalLength = this._BeforeMAZ.Count;
            // With an empty before list the loop is skipped and iIndex 0 is not below -1, which
            // selects ADD.
            if (iOriginalLength == 0)
                iOriginalLength = -1;
            for (int i = 0; i < iOriginalLength; i++)
            {
                if (this._BeforeMAZ[i].ControllerID == oAfterMAZ.ControllerID)
                {
                    break;
                }
                iIndex++;
            }


            /** Updata UserCredentials.DefaultZone and CredentialFunction and ControllerFunctionGroupZones.FGZone using the existing MasterAccessZone. **/
            if (iIndex < iOriginalLength)
            {
                this.UpdateUserCredentialsInMDG(command, ModifyMethod.UPDATE, oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneIndex);
                this.UpdateFunctionGroups(command, ModifyMethod.UPDATE, oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneIndex);
            }                
            else
            {
                this.UpdateUserCredentialsInMDG(command, ModifyMethod.ADD, oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneIndex);
                this.UpdateFunctionGroups(command, ModifyMethod.ADD, oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneIndex);
                this.UpdateUserCredentialsInFG(command, ModifyMethod.ADD, oAfterMAZ.ControllerID);
            }
        }

        /// <summary>
        /// Returns early when the group has no credentials. Otherwise reads the controller's
        /// PortAddr, XAddr and DTAddr, runs the batch procedure for ADD, UPDATE or DELETE, and
        /// inserts one MDGTempTransactionSets row per matching credential with the chosen command
        /// name and TranID 0.
        /// </summary>
        private void UpdateUserCredentialsInMDG(SqlCommand command, ModifyMethod eType, int iControllerId, int iMAZIndex)
        {
            try
            {
                /*check if any credential exists */
                command.CommandText = "SL_MDG_FetchMasterDoorGroupUserCredentials";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                SqlDataReader reader = command.ExecuteReader();
                command.Parameters.Clear();
                if (!reader.HasRows)
                {
                    reader.Close();
                    return;
                }
                reader.Close();

                command.CommandText = "sp_FetchControllerInfo";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@ControllerID", iControllerId);
                string sPortAddr = "";
                string sXAddr = "";
                string sDT = "";
                string sCommandID = "";
                reader = command.ExecuteReader();
                command.Parameters.Clear();
                // Only the first row of controller info is read; without a row the three address
                // strings stay empty.
                while (reader.Read())
                {
                    sPortAddr = reader["PortAddr"].ToString();
                    sXAddr = reader["XAddr"].ToString();
                    sDT = reader["DTAddr"].ToString();
                    break;
                }
                reader.Close();

                // Any other ModifyMethod runs no batch procedure and leaves sCommandID empty for
                // the insert below.
                switch (eType)
                {
                    case ModifyMethod.ADD:
                        command.CommandText = "SL_MDG_BatchCreatePanelCredentialZone";
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerId", iControllerId);
                        command.Parameters.AddWithValue("@Zone", iMAZIndex);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        sCommandID = "ADD_CREDENTIAL";
                        break;


                    case ModifyMethod.UPDATE:
                        command.CommandText = "SL_MDG_BatchUpdatePanelCredentialZone";
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerId", iControllerId);
                        command.Parameters.AddWithValue("@Zone", iMAZIndex);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        sCommandID = "REZONE_CREDENTIAL";
                        break;


                    case ModifyMethod.DELETE:
                        command.CommandText = "SL_MDG_BatchDeletePanelCredential";
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerID", iControllerId);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        sCommandID = "DELETE_CREDENTIAL";
                        break;
                }
                
                /********** Records Transaction Information into MDGTempTransationSets ***********/
                StringBuilder CmdText = new StringBuilder();
                CmdText.AppendLine("INSERT INTO MDGTempTransactionSets (TranID, ControllerID, DeviceType, DeviceID, WorkstationName, OperatorID, ServerName, PortAddr, XAddr, DTAddr)");
                // DISTINCT keeps a credential with several function rows to one entry. Workstation
                // and server names go in as parameters, and a null server name is sent as an empty
                // string.
                CmdText.AppendFormat("(SELECT DISTINCT 0, {0}, N'{1}', UserCredentials.CredentialID, @WorkstationName, {2}, @ServerName, {3}, {4}, {5}", iControllerId, sCommandID, _DoorFunctions.VelocityClient.OperatorID, sPortAddr, sXAddr, sDT).AppendLine();
                /** Find a link between UserCredentials and UserCredentialFunctions tables. **/
                CmdText.AppendLine("FROM UserCredentials with (nolock) INNER JOIN UserCredentialFunctions with (nolock) ON UserCredentials.CredentialID = UserCredentialFunctions.CredentialID");
                /** Make sure the function index is not 32, MasterDoorGroup ID matches, that the credentials are not templates and are activated**/
                CmdText.AppendFormat("WHERE [Function] <> 32 AND MasterDoorGroupID = {0} AND IsTemplate = 0 AND HostIsActivated = 1)", _MasterDoorGroupID);

                command.CommandText = CmdText.ToString();
                command.CommandType = System.Data.CommandType.Text;
                command.Parameters.AddWithValue("@WorkstationName", Environment.MachineName);
                command.Parameters.AddWithValue("@ServerName", (object)_DoorFunctions.VelocityClient.ServerName ?? "");
                command.ExecuteNonQuery();
                command.Parameters.Clear();
                /********** Records Transaction data into MDGTempTransationSets END! ***********/
            }
            catch (Exception e)
            {
                UtilityFunctions.LogError("An Exception has occurred in UpdateUserCredentialsInMDG: {0}", e.Message);
                UtilityFunctions.LogError("UpdateUserCredentialsInMDG Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("UpdateUserCredentialsInMDG Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred in UpdateUserCredentialsInMDG: " + e.Message);
            }
        }

        /// <summary>
        /// Loads this group's function group extension functions and, per item, applies ADD
        /// (finding or allocating the controller's function group index, then creating the zone
        /// entry), UPDATE (rezoning) or DELETE (removing it and packing the index with the
        /// extension ID). One transaction set entry is recorded per item in a single transaction
        /// added to _Transactions.
        /// </summary>
        private void UpdateFunctionGroups(SqlCommand command, ModifyMethod eType, int iControllerId, int iMAZIndex)
        {
            try
            {
                /*check if any function group extension exists */
                command.CommandText = "SL_MDG_FetchFunctionGroupExtbyMasterDoorGroup";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                SqlDataReader reader = command.ExecuteReader();
                command.Parameters.Clear();
                if (!reader.HasRows)
                {
                    reader.Close();
                    return;
                }

                List<FunctionGroup> FG = new List<FunctionGroup>();
                while (reader.Read())
                {
                    FunctionGroup OneFunctionGroup = new FunctionGroup();
                    OneFunctionGroup.FunctionGroupExtensionFunctionID = int.Parse(reader["FunctiongroupExtensionFunctionID"].ToString());
                    OneFunctionGroup.FunctionGroupExtensionID = int.Parse(reader["FunctiongroupExtensionID"].ToString());
                    OneFunctionGroup.FunctionGroupID = int.Parse(reader["FunctionGroupID"].ToString());
                    FG.Add(OneFunctionGroup);
                }
                reader.Close();

                // One transaction covers all items of this call; it is begun only once the list is
                // known to be non-empty.
                int iTransaction = _DoorFunctions.VelocityClient.BeginTransaction();

                int iFunctionGroupIndex = 0;
                int iFGFGXID = -1;
                for (int i = 0; i < FG.Count; i++)
                {
                    switch (eType)
                    {
                        case ModifyMethod.ADD:
                            iFunctionGroupIndex = 0;
                            command.CommandText = "Select FunctionGroupIndex from FunctionGroupIDToFGIndex where FunctionGroupID = " + FG[i].FunctionGroupID + " AND ControllerID = " + iControllerId;
                            command.CommandType = System.Data.CommandType.Text;
                            // A missing mapping leaves iFunctionGroupIndex at 0, which triggers
                            // allocation below.
                            object o = command.ExecuteScalar();
                            if (o != null)
                            {
                                iFunctionGroupIndex = int.Parse(o.ToString());                                
                            }
                            if (iFunctionGroupIndex == 0)
                            {
                                //No FG index for group, insert the first one we can find
                                command.CommandText = "kek_GetNextAvailableFunctionGroupIndex";
                                command.CommandType = System.Data.CommandType.StoredProcedure;
                                command.Parameters.AddWithValue("@ControllerId", iControllerId);
                                o = command.ExecuteScalar();
                                command.Parameters.Clear();
                                iFunctionGroupIndex = int.Parse(o.ToString());
                                // When kek_GetNextAvailableFunctionGroupIndex yields 0 the method
                                // returns at once: later items are not processed and the begun
                                // transaction is not added to _Transactions.
                                if (iFunctionGroupIndex == 0)
                                {
                                    UtilityFunctions.LogInfo("No Function Group Index is available for Controller ID [{0}]", iControllerId);
                                    return;
                                }

                                command.CommandType = System.Data.CommandType.Text;
                                // The mapping row is written before the panel entry, so later
                                // lookups for the same function group and controller in this loop
                                // find this index.
                                command.CommandText = "INSERT INTO FunctionGroupIDToFGIndex (FunctionGroupID, ControllerID, FunctionGroupIndex) Values ( " + FG[i].FunctionGroupID + ", " + iControllerId + ", " + iFunctionGroupIndex + ")";
                                command.ExecuteNonQuery();
                            }

                            command.CommandType = System.Data.CommandType.StoredProcedure;
                            command.CommandText = "sp_CreatePanelFunctionGroupExtensionZone";
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", FG[i].FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@FunctionGroupIndex", iFunctionGroupIndex);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.Parameters.AddWithValue("@Zone", iMAZIndex);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();

                            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "UPDATE_FGEXTENSION", FG[i].FunctionGroupExtensionID);
                            UtilityFunctions.LogInfo("Added command: UPDATE_FGEXTENSION, Function Group Extension ID [{0}] to Controller ID [{1}]", FG[i].FunctionGroupExtensionID, iControllerId);
                            break;


                        case ModifyMethod.UPDATE:
                            command.CommandType = System.Data.CommandType.StoredProcedure;
                            command.CommandText = "sp_UpdatePanelFunctionGroupExtensionZone";
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", FG[i].FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.Parameters.AddWithValue("@Zone", iMAZIndex);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();

                            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "UPDATE_FGEXTENSION", FG[i].FunctionGroupExtensionID);
                            UtilityFunctions.LogInfo("Added command: UPDATE_FGEXTENSION, Function Group Extension ID [{0}] to Controller ID [{1}]", FG[i].FunctionGroupExtensionID, iControllerId);
                            break;


                        case ModifyMethod.DELETE:
                            iFunctionGroupIndex = 0;
                            command.CommandText = "Select FunctionGroupIndex from FunctionGroupIDToFGIndex where FunctionGroupID = " + FG[i].FunctionGroupID + " AND ControllerID = " + iControllerId;
                            command.CommandType = System.Data.CommandType.Text;
                            // The index is read before the panel entry is removed because it is
                            // packed into the DELETE_FGEXTENSION parameter; the byte cast keeps
                            // only its low 8 bits.
                            iFunctionGroupIndex = int.Parse(command.ExecuteScalar().ToString());


                            command.CommandText = "sp_DeletePanelFunctionGroupExtension";
                            command.CommandType = System.Data.CommandType.StoredProcedure;
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", FG[i].FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();

                            iFGFGXID = _DoorFunctions.PackDeletedFGExtensionParam((byte)iFunctionGroupIndex, FG[i].FunctionGroupExtensionID);
                            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "DELETE_FGEXTENSION", iFGFGXID);
                            UtilityFunctions.LogInfo("Added command: DELETE_FGEXTENSION, Function Group Extension ID [{0}] to Controller ID [{1}]", FG[i].FunctionGroupExtensionID, iControllerId);
                            break;
                    }
                }
                this._Transactions.Add(iTransaction);
            }
            catch (Exception e)
            {                
                UtilityFunctions.LogError("An Exception has occurred in UpdateFunctionGroups: {0}", e.Message);
                UtilityFunctions.LogError("UpdateFunctionGroups Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("UpdateFunctionGroups Exception Source: {0}", e.Source);
                throw new Exception("An Exception has occurred in UpdateFunctionGroups: " + e.Message);
            }
        }

        /// <summary>
        /// Handles credentials reached through function groups on one controller: fetches the add
        /// or delete list, runs the matching batch procedure, then records ADD_CREDENTIAL or
        /// DELETE_CREDENTIAL for each activated credential that is not a template. Any other
        /// ModifyMethod leaves reader null and returns without work.
        /// </summary>
        private void UpdateUserCredentialsInFG(SqlCommand command, ModifyMethod eType, int iControllerId)
        {
            try
            {
                SqlDataReader reader = null;

                /** Get the ADD or Delete list. **/
                switch (eType)
                {
                    case ModifyMethod.ADD:
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_FetchUserCredentialsByMasterDoorGroupThroughFGtoAdd";
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        command.Parameters.AddWithValue("@CtrlID", iControllerId);
                        reader = command.ExecuteReader();
                        command.Parameters.Clear();
                        break;

                    case ModifyMethod.DELETE:
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_FetchUserCredentialsByMasterDoorGroupThroughFGtoDelete";
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        command.Parameters.AddWithValue("@CtrlID", iControllerId);
                        reader = command.ExecuteReader();
                        command.Parameters.Clear();
                        break;
                }
                if (reader == null)
                    return;

                /* Exit if there is no matching user credential. */
                if (!reader.HasRows)
                {
                    // An empty list returns before the batch procedure runs and before a
                    // transaction is begun.
                    reader.Close();
                    return;
                }

                List<ModifyCredential> CreList = new List<ModifyCredential>();
                while (reader.Read())
                {
                    ModifyCredential OneCred = new ModifyCredential();
                    OneCred.CredentialID = int.Parse(reader["CredentialID"].ToString());
                    OneCred.IsHostActivated = bool.Parse(reader["HostIsActivated"].ToString());
                    OneCred.IsTemplate = bool.Parse(reader["IsTemplate"].ToString());
                    CreList.Add(OneCred);
                }
                // The list is read fully and the reader closed before the batch procedure runs on
                // the same connection.
                reader.Close();

                /** Change the Begining or End of the lists. **/
                switch (eType)
                {
                    case ModifyMethod.ADD:
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_BatchCreatePanelCredentialZone_FG";
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerId", iControllerId);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        break;

                    case ModifyMethod.DELETE:
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_BatchDeletePanelCredential_FG";
                        command.Parameters.AddWithValue("@MDGID", this._MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerID", iControllerId);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        break;
                }

                int iTransaction = _DoorFunctions.VelocityClient.BeginTransaction();
                for (int i = 0; i < CreList.Count; i++)
                {
                    switch (eType)
                    {
                        case ModifyMethod.ADD:
                            // continue moves to the next credential, so templates and inactive
                            // credentials get no transaction entry even though the batch procedure
                            // above ran for the whole list.
                            if (CreList[i].IsTemplate || !CreList[i].IsHostActivated)
                                continue;
                            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "ADD_CREDENTIAL", CreList[i].CredentialID);
                            UtilityFunctions.LogInfo("Added command: ADD_CREDENTIAL, Credential ID [{0}] to Controller ID [{1}]", CreList[i].CredentialID, iControllerId);     
                            break;


                        case ModifyMethod.DELETE:
                            if (CreList[i].IsTemplate || !CreList[i].IsHostActivated)
                                continue;
                            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "DELETE_CREDENTIAL", CreList[i].CredentialID);
                            UtilityFunctions.LogInfo("Added command: DELETE_CREDENTIAL, Credential ID [{0}] to Controller ID [{1}]", CreList[i].CredentialID, iControllerId);              
                            break;
                    }
                }
                this._Transactions.Add(iTransaction);
            }
            catch (Exception e)
            {                
                UtilityFunctions.LogError("Exception has occurred in UpdateUserCredentialsInFG: {0}", e.Message);
                UtilityFunctions.LogError("UpdateUserCredentialsInFG Exception Stack Trace: {0}", e.StackTrace);
                UtilityFunctions.LogError("UpdateUserCredentialsInFG Exception Source: {0}", e.Source);
                throw new Exception("Exception has occurred in UpdateUserCredentialsInFG: " + e.Message);
            }
        }

        /// <summary>
        /// Queues DELETE for credentials and function groups on the before zone's controller only
        /// when no after zone uses that controller; otherwise nothing is queued here. Example:
        /// before controllers {3,5} and after {5}: only controller 3 is cleared.
        /// </summary>
        private void DeleteUserAndFuncG(SqlCommand command, MasterAccessZone oBeforeMAZ)
        {
            bool blnFound = true;
            int iLength = this._AfterMAZ.Count;
            // An empty after list becomes -1, so the loop is skipped and blnFound stays true.
            if (iLength == 0)
                iLength = -1;
            for (int i = 0; i < iLength; i++)
            {
                if (this._AfterMAZ[i].ControllerID == oBeforeMAZ.ControllerID)
                {
                    blnFound = false;
                    break;
                }
            }
            if (blnFound)
            {
                this.UpdateUserCredentialsInMDG(command, ModifyMethod.DELETE, oBeforeMAZ.ControllerID, oBeforeMAZ.MasterAccessZoneIndex);
                this.UpdateFunctionGroups(command, ModifyMethod.DELETE, oBeforeMAZ.ControllerID, oBeforeMAZ.MasterAccessZoneIndex);
                this.UpdateUserCredentialsInFG(command, ModifyMethod.DELETE, oBeforeMAZ.ControllerID);
            }
        }
        #endregion

        #endregion

    }

}
