/*
 * Keeps one door group in memory, edits its list of doors, and writes the group, its door rows and
 * its per-controller access zones to the SQL database, queuing controller download transactions
 * for access zones, credentials and function groups. The loading constructor reads the group row
 * and snapshots its linked access zones into _BeforeAccessZones; the door list is loaded lazily
 * into _Doors and _OriginalDoors. UpdateDoorGroup validates, decides through AccessZoneChanged
 * whether zones must be rebuilt, checks conflicts, takes credential and function group locks, then
 * saves the group row, the doors and the zones in that order and reloads its state through
 * CleanUp. Delete takes a component lock, counts dependants, optionally strips them, deletes, and
 * resets the object through DeleteCleanup. The private helpers share one SqlCommand, clearing its
 * parameters between calls, and append transaction ids to _Transactions, which the callers end as
 * one batch.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using VelocityAdapter;
using VelocityAdapter.Exceptions;
using VelocityDoorGroups.AccessConflicts;
using VelocityDoorGroups.AccessZones;
using VelocityDoorGroups.Exceptions;
using VelocityDoorGroups.FunctionGroups;
using VelocityDoorGroups.Locks;
using VelocityDoorGroups.MasterDoors;
using VelocityDoorGroups.TimeZones;
using VelocityDoorGroups.Utilities;

namespace VelocityDoorGroups.Doors
{
    /// <summary>
    /// An instance starts either as a new group (_IsNew true, _DoorGroupID -1) or as a loaded one.
    /// A successful UpdateDoorGroup turns a new group into a loaded one through CleanUp, and a
    /// successful Delete turns a loaded group back into a new-like one through DeleteCleanup, so
    /// the same object can be used again after either.
    /// </summary>
    internal class DoorGroup : IDoorGroup
    {
        #region Private Members

        private enum ModifyMethod
        {
            ADD = 1,
            UPDATE,
            DELETE
        }

        /// <summary>
        /// Component type passed, with the group id and an empty string, to ComponentIsLocked,
        /// LockComponent and ReleaseComponent. Only Delete takes and releases this component lock;
        /// UpdateDoorGroup relies on credential and function group locks instead.
        /// </summary>
        private const int DoorGroupComponentType = 21;

        private int _DoorGroupID = -1;
        private string _DoorGroupName = "";
        /// <summary>
        /// Decides insert versus update in SaveDoorGroup, blocks Delete on an unsaved group, and in
        /// UpdateDoorGroup decides whether change detection, conflict checks, locking and
        /// credential or function group updates run. It keeps its starting value through the whole
        /// save and is set false only by the loading constructor and CleanUp, so SaveAccessZones
        /// still sees whether the group was new when the call began.
        /// </summary>
        private bool _IsNew = true;
        /// <summary>
        /// Tag and Alert are stored on the group row and copied into every access zone
        /// ConstructAfterAccessZone builds, which is why AccessZoneChanged treats a change in
        /// either as a zone change when the group has doors.
        /// </summary>
        private bool _Tag = false;
        private bool _Alert = false;
        /// <summary>
        /// Set once InitializeDGDoorCollection has filled _Doors and _OriginalDoors. Every public
        /// member that touches the door list tests it first, so the loaded doors are merged in
        /// before any add, update or remove is applied to the list.
        /// </summary>
        private bool _CollectionInit = false;

        /// <summary>
        /// Permission source taken from DoorGroupComponent; CanAddNew is checked by the new-group
        /// constructor, CanSave by UpdateDoorGroup and CanDelete by Delete. The loading constructor
        /// assigns it only after the group row is found.
        /// </summary>
        private IComponent _Security = null;
        /// <summary>
        /// Supplies connections, component locks, transaction-set inserts, detail logging and the
        /// VelocityClient used to begin transactions and broadcast the Added, Modified and Deleted
        /// messages.
        /// </summary>
        private DoorUtil _DoorFunctions = null;
        /// <summary>
        /// Snapshot of the doors as first loaded, holding the same objects that were placed in
        /// _Doors. UpdateDoorGroupDoor replaces slots in _Doors rather than editing objects, so the
        /// snapshot keeps the old values that LogDoorGroupDoorChanges compares against.
        /// </summary>
        private List<DoorGroupDoor> _OriginalDoors = new List<DoorGroupDoor>();
        /// <summary>
        /// Working door list. Each entry's Index equals its position: AddDoorGroupDoor assigns
        /// Count, and RemoveDoorGroupDoor shifts later indexes down before removing, so
        /// UpdateDoorGroupDoor and RemoveDoorGroupDoor can match an entry by DoorGroupDoorID
        /// together with Index.
        /// </summary>
        private List<DoorGroupDoor> _Doors = new List<DoorGroupDoor>();
        /// <summary>
        /// Doors removed from _Doors since the last load. SaveDoorGroupDoors deletes rows only for
        /// entries whose IsNew is false, and any non-empty list makes AccessZoneChanged report a
        /// change.
        /// </summary>
        private List<DoorGroupDoor> _DeleteDoors = new List<DoorGroupDoor>();
        /// <summary>
        /// Access zones the group was linked to when loaded or last saved, read by
        /// ConstructBeforeAccessZone. SaveAccessZones compares them with _AfterAccessZones to
        /// decide which zones to keep, reuse, modify, create or delete, and
        /// UpdateUserCredentialAndFunctionGroup uses them to tell a rezone from an add.
        /// </summary>
        private List<AccessZone> _BeforeAccessZones = new List<AccessZone>();
        /// <summary>
        /// Access zones the current door list needs, one per controller, rebuilt by
        /// ConstructAfterAccessZone during SaveAccessZones and filled with reused or newly assigned
        /// zone ids and indexes as the comparison proceeds.
        /// </summary>
        private List<AccessZone> _AfterAccessZones = new List<AccessZone>();

        /// <summary>
        /// Transaction ids begun by DownloadAccessZone, UpdateUserCredentialsInDG,
        /// UpdateFunctionGroups and UpdateUserCredentialsInFG. They are not ended where they are
        /// begun; SaveAccessZones and Delete pass the whole list to EndTransactionBatch and then
        /// clear it, and ResetResults clears it at the start of each operation.
        /// </summary>
        private List<int> _Transactions = new List<int>();
        /// <summary>
        /// Result object filled and returned by Delete and UpdateDoorGroup; ResetResults sets
        /// Success false and empties both messages before each run.
        /// </summary>
        private DoorGroupResult _ModifyResult = new DoorGroupResult();
        #endregion

        #region Constructors

        //New
        public DoorGroup(DoorUtil dFunctions)
        {
            // Builds an unsaved group; no door group row is read. The operator needs CanAddNew on
            // the door group component, otherwise construction fails with code 11007 and no object
            // is returned.
            _DoorFunctions = dFunctions;
            _Security = _DoorFunctions.DoorGroupComponent;

            if (!_Security.CanAddNew)
            {
                throw new VelocityPermissionDeniedException("Access denied: Operator does not have permission to add new door groups.", 11007);
            }
        }

        //New based on existing
        public DoorGroup(DoorUtil dFunctions, int iDoorGroupId)
        {
            // Loads an existing group on one connection: the group row gives name, Tag and Alert,
            // then ConstructBeforeAccessZone reads the linked access zones into _BeforeAccessZones
            // with the same command. Doors are not loaded here; they come on first use of the door
            // list.
            _DoorFunctions = dFunctions;
            ISQLConnect sqlCon = _DoorFunctions.GetConnection();
            SqlCommand command = sqlCon.Connection.CreateCommand();
            command.CommandText = "Select * From [DoorGroups] Where [DoorGroupID] = " + iDoorGroupId.ToString();
            System.Data.SqlClient.SqlDataReader reader = null;
            try
            {
                reader = command.ExecuteReader();

                //If there are records then populate
                if (reader.HasRows)
                {
                    // Should more than one row come back, the last row's values win. bool.Parse
                    // needs the text True or False, which is what ToString gives for a bit column.
                    while (reader.Read())
                    {
                        _DoorGroupName = reader["DoorGroupName"].ToString();
                        _Tag = bool.Parse(reader["Tag"].ToString());
                        _Alert = bool.Parse(reader["Alert"].ToString());
                    }

                    // The reader is closed before ConstructBeforeAccessZone reuses the command,
                    // because a connection carries one open reader at a time unless multiple
                    // active result sets are enabled; the second Close in finally then has no
                    // effect.
                    reader.Close();

                    _IsNew = false;
                    _DoorGroupID = iDoorGroupId;
                    // _Security is assigned only on this path; when the row is missing the
                    // constructor throws, so no object with a null _Security comes out of it.
                    _Security = _DoorFunctions.DoorGroupComponent;

                    ConstructBeforeAccessZone(command);
                }
                else
                {
                    // A missing id is an error rather than an empty group; the finally block still
                    // closes the reader and returns the connection.
                    throw new VelocityException("Door Group [" + iDoorGroupId.ToString() + "] does not exist.");
                }
            }
            finally
            {
                if (reader != null)
                    reader.Close();
                // The connection goes back whether loading succeeded or threw.
                _DoorFunctions.ReleaseConnection(sqlCon);
            }
        }
        #endregion

        #region Public Members and Methods

        public int DoorGroupID
        {
            get
            {
                return _DoorGroupID;
            }
        }

        public string DoorGroupName
        {
            get
            {
                return _DoorGroupName;
            }
            set
            {
                _DoorGroupName = value;
            }
        }

        public bool Tag
        {
            get
            {
                return _Tag;
            }
            set
            {
                _Tag = value;
            }
        }

        public bool Alert
        {
            get
            {
                return _Alert;
            }
            set
            {
                _Alert = value;
            }
        }

        /// <summary>
        /// The door list is loaded on first use, or when an existing group is saved.
        /// </summary>
        public IEnumerator<IDoorGroupDoor> Doors
        {
            get
            {
                if (!_CollectionInit)
                {
                    InitializeDGDoorCollection();
                }

                // A new DoorGroupDoors is built on each read from the group id and the working
                // list _Doors, which by then holds unsaved adds and lacks removed doors.
                return new DoorGroupDoors(_DoorGroupID, _Doors);
            }
        }

        public int DoorCount
        {
            get
            {
                // Counts the working list, so unsaved adds are included and removed doors are not.
                if (!_CollectionInit) InitializeDGDoorCollection();

                return _Doors.Count;
            }
        }

        /// <summary>
        /// Loads the collection as a side effect, like the other door members. The returned door
        /// carries the current _DoorGroupID, which is -1 for an unsaved group, and joins the group
        /// only through AddDoorGroupDoor.
        /// </summary>
        public IDoorGroupDoor GetNewDoorGroupDoor()
        {
            if (!_CollectionInit) InitializeDGDoorCollection();

            return new DoorGroupDoor(_DoorGroupID);
        }

        public void AddDoorGroupDoor(IDoorGroupDoor oDoorGroupDoor)
        {
            if (!_CollectionInit) InitializeDGDoorCollection();

            // The as cast expects the concrete DoorGroupDoor produced by GetNewDoorGroupDoor;
            // another implementation of IDoorGroupDoor becomes null here.
            DoorGroupDoor oDG = oDoorGroupDoor as DoorGroupDoor;

            // Throws DoorGroupValidationException when the door has no reader or time zone, when
            // its controller has no unused access zone, or when the same reader is already in
            // _Doors.
            ValidateDoorGroupDoor(oDG, true);

            // The new door's Index is its position: with doors at indexes 0, 1 and 2, the added
            // door gets 3. Nothing reaches the database until UpdateDoorGroup.
            oDG.Index = _Doors.Count;
            _Doors.Add(oDG);
        }

        public void UpdateDoorGroupDoor(IDoorGroupDoor oDoorGroupDoor)
        {
            if (!_CollectionInit) InitializeDGDoorCollection();

            // An entry is found by DoorGroupDoorID together with Index, so entries that share a
            // DoorGroupDoorID are told apart by position. If no entry matches, the call does
            // nothing.
            for (int idx = 0; idx < _Doors.Count; idx++)
            {
                if (_Doors[idx].DoorGroupDoorID == oDoorGroupDoor.DoorGroupDoorID &&
                    _Doors[idx].Index == oDoorGroupDoor.Index)
                {
                    DoorGroupDoor oCheckRecord = oDoorGroupDoor as DoorGroupDoor;

                    // With bAddDoorGroupDoor false the reader may repeat only at the entry's own
                    // Index, so keeping the reader and changing the time zone passes, while
                    // switching to a reader held by another entry throws 13009.
                    ValidateDoorGroupDoor(oCheckRecord, false);

                    // The slot is replaced rather than the old object edited, so _OriginalDoors
                    // keeps the previous reader and time zone for LogDoorGroupDoorChanges, and
                    // AccessZoneChanged later finds the difference through DoorGroupDoorIsEqual.
                    _Doors[idx] = oCheckRecord;
                    break;
                }
            }
        }

        public void RemoveDoorGroupDoor(IDoorGroupDoor oDoorGroupDoor)
        {
            if (!_CollectionInit) InitializeDGDoorCollection();

            int iRemoveIndex = -1;

            for (int idx = 0; idx < _Doors.Count; idx++)
            {
                if (_Doors[idx].DoorGroupDoorID == oDoorGroupDoor.DoorGroupDoorID &&
                    _Doors[idx].Index == oDoorGroupDoor.Index)
                {
                    iRemoveIndex = idx;

                    //update indexes
                    UpdateIndices(iRemoveIndex);
                    // Indexes are shifted before removal so they stay equal to positions: removing
                    // index 1 from 0,1,2,3 turns the two later entries into 1 and 2, and after
                    // RemoveAt the list reads 0,1,2.
                    break;
                }
            }

            // A door that matched nothing is ignored without an error.
            if (iRemoveIndex > -1)
            {
                // The removed door is remembered so SaveDoorGroupDoors can delete its row; a door
                // added and removed before any save is skipped there because it is still new.
                _DeleteDoors.Add(_Doors[iRemoveIndex]);
                _Doors.RemoveAt(iRemoveIndex);
            }
        }

        //Deleting will also delete Master Door Groups and associated user
        //credentials
        public IDoorGroupResult Delete(bool bModifyRelatedItems)
        {
            // A group that was never saved, or was already deleted and reset by DeleteCleanup, has
            // no row to delete, so this throws 13003 before any connection is taken.
            if (_IsNew)
                throw new DoorGroupValidationException("You must add the door group before you can delete it.", 13003);

            if (!_Security.CanDelete)
            {
                throw new VelocityPermissionDeniedException("Access denied: Operator does not have permission to delete door groups.", 11005);
            }

            ISQLConnect sqlCon = null;
            SqlCommand command = null;

            UtilityFunctions.LogInfo("Deleting door group......");

            // Tracks whether the component lock and the credential and function group locks still
            // need releasing; each branch that releases them itself sets it false so the finally
            // block does not release twice.
            bool bLocksObtained = false;
            try
            {
                sqlCon = _DoorFunctions.GetConnection();
                command = sqlCon.Connection.CreateCommand();

                // Clears leftover transactions, after zones and result text from an earlier call
                // before anything new is queued.
                ResetResults();

                // LockDoorGroup returns false both when the row is gone and when another holder
                // already has the component lock; either way the failure result below is returned
                // without deleting.
                if (LockDoorGroup(command))
                {
                    bLocksObtained = true;
                    //Data for audit report if necessary
                    int iAffectedCredentials = 0;
                    int iAffectedFunctions = 0;
                    int iAffectedMDGs = 0;

                    // Three counts follow: credentials, function group extension rows and master
                    // door groups tied to the group. They are only logged and tested for zero.
                    // Each reader is closed before the command is reused, and Parameters.Clear
                    // right after ExecuteReader is fine because the parameters have already been
                    // sent.
                    command.CommandType = CommandType.StoredProcedure;
                    command.CommandText = "sp_FetchDoorGroupUserCredentials";
                    command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                    SqlDataReader DGCredentials = command.ExecuteReader();
                    command.Parameters.Clear();

                    while (DGCredentials.Read())
                    {
                        iAffectedCredentials++;
                    }

                    DGCredentials.Close();

                    command.CommandType = CommandType.StoredProcedure;
                    command.CommandText = "sp_FetchFunctionGroupExtbyDoorGroup";
                    command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                    SqlDataReader DGFunctions = command.ExecuteReader();
                    command.Parameters.Clear();

                    while (DGFunctions.Read())
                    {
                        iAffectedFunctions++;
                    }

                    DGFunctions.Close();

                    command.CommandType = CommandType.StoredProcedure;
                    command.CommandText = "SL_DG_FetchMasterDoorGroupsByDG";
                    command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                    SqlDataReader DGMDGs = command.ExecuteReader();
                    command.Parameters.Clear();

                    while (DGMDGs.Read())
                    {
                        iAffectedMDGs++;
                    }

                    DGMDGs.Close();

                    UtilityFunctions.LogInfo("Number of credentials affected by deleting door group: {0}", iAffectedCredentials);
                    UtilityFunctions.LogInfo("Number of function groups affected by deleting door group: {0}", iAffectedFunctions);
                    UtilityFunctions.LogInfo("Number of master door groups affected by deleting door group: {0}", iAffectedMDGs);

                    // Any dependant makes the deletion depend on bModifyRelatedItems: with it,
                    // UpdateRelatedDoorGroupItems locks and strips the credentials and function
                    // group entries first; without it, the group is left untouched and a failure
                    // result is returned.
                    if (iAffectedMDGs > 0 || iAffectedFunctions > 0 || iAffectedCredentials > 0)
                    {
                        if (bModifyRelatedItems)
                        {
                            // UpdateRelatedDoorGroupItems returns false only when ObtainLocks
                            // finds locked credentials or function groups, which happens before it
                            // changes anything.
                            if (UpdateRelatedDoorGroupItems(command))
                            {

                                if (DeleteDoorGroup(command))
                                {
                                    // After the rows are gone, master door groups are told about
                                    // the change with the deletion flag set, the door differences
                                    // are written to the detail log, and the Deleted message is
                                    // broadcast.
                                    MasterDoorGroupSupport.UpdateMasterDoorGroupOnDoorGroupChange(_DoorFunctions, _DoorGroupID, _DoorGroupName, true);
                                    LogDoorGroupDoorChanges();

                                    _DoorFunctions.VelocityClient.SendMessage("Deleted", "Door Group", _DoorGroupID.ToString(), _DoorGroupName, 1056);
                                }
                            }
                            else
                            {
                                // Returning here leaves bLocksObtained true, so the finally block
                                // releases the door group component lock and calls ReleaseLocks.
                                _ModifyResult.FailMessage = "Unable to delete door group. There were locks on relevant user credentials and/or function groups.";
                                _ModifyResult.Success = false;
                                return _ModifyResult;
                            }

                            // Locks are released as soon as the delete is done, and the flag is
                            // cleared so the finally block does not release them again.
                            ReleaseLocks(command);
                            _DoorFunctions.ReleaseComponent(DoorGroupComponentType, _DoorGroupID, "");
                            bLocksObtained = false;
                        }
                        else
                        {
                            // Refusal path: nothing was changed, and the finally block still
                            // releases the component lock taken above.
                            _ModifyResult.FailMessage = "Unable to delete door group. There are credentials, function groups, and master door groups associated with this door group.";
                            _ModifyResult.Success = false;
                            return _ModifyResult;
                        }
                    }
                    else
                    {
                        // No dependants: the group is deleted directly without taking credential
                        // or function group locks.
                        if (DeleteDoorGroup(command))
                        {
                            MasterDoorGroupSupport.UpdateMasterDoorGroupOnDoorGroupChange(_DoorFunctions, _DoorGroupID, _DoorGroupName, true);
                            LogDoorGroupDoorChanges();

                            _DoorFunctions.VelocityClient.SendMessage("Deleted", "Door Group", _DoorGroupID.ToString(), _DoorGroupName, 1056);
                        }

                        
                        ReleaseLocks(command);
                        _DoorFunctions.ReleaseComponent(DoorGroupComponentType, _DoorGroupID, "");
                        bLocksObtained = false;
                    }

                    // Ends every transaction queued by DownloadAccessZone and by the credential
                    // and function group helpers as one batch.
                    if (_Transactions.Count > 0)
                    {
                        _DoorFunctions.EndTransactionBatch(_Transactions);
                        _Transactions.Clear();
                    }

                    UtilityFunctions.LogInfo("Door Group [{0}] '{1}' has been successfully deleted.", _DoorGroupID, _DoorGroupName);
                    _ModifyResult.SuccessMessage = "Door Group [" + _DoorGroupID.ToString() + "] '" + _DoorGroupName + "' has been successfully deleted.";
                    _ModifyResult.Success = true;

                    // Resets the object to the new-group state with _DoorGroupID -1. A second
                    // Delete then throws 13003, and an UpdateDoorGroup would take the insert path
                    // after name validation, which rejects the now empty name unless a new one is
                    // set first.
                    DeleteCleanup();
                    return _ModifyResult;
                }
                else
                {
                    // The component lock was never taken, so the finally block only returns the
                    // connection.
                    _ModifyResult.FailMessage = "Unable to lock door group. Door group may be in use by another operator.";
                    _ModifyResult.Success = false;
                    return _ModifyResult;
                }
            }
            catch (SqlException sqlEx)
            {
                // Only SqlExceptions raised in this method's own body, such as from the counting
                // queries, arrive here; the private helpers wrap theirs in a plain Exception,
                // which the last catch handles. Severity class 20 and above are SQL Server's fatal
                // levels that end the connection, hence the connection-lost message.
                UtilityFunctions.LogError("A SqlException has occurred in DoorGroup.Delete: {0}", sqlEx.Message);

                if (sqlEx.Class >= (byte)20)
                {
                    throw new VelocityException("Connection to Velocity database lost.");
                }
                else
                {
                    throw new VelocityException("Failed to delete door group.");
                }
            }
            catch (DoorGroupValidationException dValEx)
            {
                // Validation errors pass through as DoorGroupValidationException so callers can
                // read their codes.
                throw dValEx;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in Delete: {0}", ex.Message);
                UtilityFunctions.LogError("Delete Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("Delete Exception Source: {0}", ex.Source);

                throw new VelocityException("Exception has occurred in Delete: " + ex.Message);
            }
            finally
            {
                // Runs on every exit path, including the early failure returns, so the component
                // lock and the connection are not left held.
                if (bLocksObtained)
                {
                    ReleaseLocks(command);
                    _DoorFunctions.ReleaseComponent(DoorGroupComponentType, _DoorGroupID, "");
                }

                _DoorFunctions.ReleaseConnection(sqlCon);
            }
        }

        public IDoorGroupResult UpdateDoorGroup()
        {
            // Saves the group row as well as doors and access zones.
            return UpdateDoorGroup(false);
        }

        /// <summary>
        /// With keepDoorGroupSame true the group row is not written, so name, Tag and Alert stay as
        /// stored, while doors and access zones are still saved. The operator needs CanSave,
        /// otherwise this throws 11006 before any connection is taken.
        /// </summary>
        public IDoorGroupResult UpdateDoorGroup(bool keepDoorGroupSame)
        {
            if (!_Security.CanSave)
            {
                throw new VelocityPermissionDeniedException("Access denied: Operator does not have permission to save door groups.", 11006);
            }

            bool bLocksObtained = false;
            ISQLConnect sqlCon = null;
            SqlCommand command = null;

            try
            {
                // Results and per-run lists are cleared before anything is validated, so an
                // earlier failed run cannot carry queued transactions into this one.
                ResetResults();

                sqlCon = _DoorFunctions.GetConnection();
                command = sqlCon.Connection.CreateCommand();

                UtilityFunctions.LogInfo("Validating Door Group [{0}] name......", _DoorGroupName);

                // Throws DoorGroupValidationException for a blank, over-long or already used name;
                // it runs for new and existing groups alike.
                ValidateDoorGroupName(command);

                UtilityFunctions.LogInfo("Door Group Name [{0}] valid!", _DoorGroupName);

                if (!_IsNew)
                {
                    // The loaded doors must be merged into _Doors before AccessZoneChanged
                    // compares them with the database.
                    if (!_CollectionInit) InitializeDGDoorCollection();

                    // When no door or Tag/Alert change affects access zones, only the group row is
                    // written and no controller download, conflict check or lock is needed. This
                    // early return skips CleanUp, so the loaded lists are kept as they are.
                    if (!AccessZoneChanged(command))
                    {
                        UtilityFunctions.LogInfo("Access Zone for Door Group [{0}] has not changed.", _DoorGroupName);

                        UtilityFunctions.LogInfo("Saving Door Group [{0}]......", _DoorGroupName);

                        // With keepDoorGroupSame true nothing is written on this path, yet a
                        // success result and the Modified message are still produced.
                        if (!keepDoorGroupSame && !SaveDoorGroup(command))
                        {
                            _ModifyResult.Success = false;
                            _ModifyResult.FailMessage = "Unable to save door group to database.";
                            return _ModifyResult;
                        }

                        _ModifyResult.Success = true;
                        _ModifyResult.SuccessMessage = "Door Group has been successfully updated. No controller downloads required since no door group doors were changed.";

                        _DoorFunctions.VelocityClient.SendMessage("Modified", "Door Group", _DoorGroupID.ToString(), _DoorGroupName, 1057);

                        return _ModifyResult;
                    }
                    else
                    {
                        // The checks run before any lock is taken, so a failing check needs
                        // nothing released. NoConflictingControllers and
                        // CheckNewControllersFGIndexSlotAvailability report problems by throwing
                        // DoorGroupValidationException, which reaches the caller unchanged;
                        // CanUpdateMDG and ObtainLocks report them as false.
                        UtilityFunctions.LogInfo("Checking for controller conflicts......");

                        NoConflictingControllers(command);

                        UtilityFunctions.LogInfo("Checking new controllers for Function Group Index slot availability......");

                        CheckNewControllersFGIndexSlotAvailability(command);

                        UtilityFunctions.LogInfo("Checking Master Door Group conflicts for door group......");

                        if (!CanUpdateMDG(_DoorGroupID))
                        {
                            UtilityFunctions.LogInfo("Unable to update master door groups for door group '{0}'.", _DoorGroupName);
                            _ModifyResult.Success = false;
                            _ModifyResult.FailMessage = "Unable to update master door groups for door group '" + _DoorGroupName + "'.";
                            return _ModifyResult;
                        }

                        UtilityFunctions.LogInfo("Master Door Groups for Door Group '{0}' can be updated.", _DoorGroupName);

                        UtilityFunctions.LogInfo("Locking relevant user credentials and/or function groups...");

                        // ObtainLocks takes nothing when any relevant credential or function group
                        // is already locked, so the failure return below has nothing to release.
                        if (!ObtainLocks(command))
                        {
                            _ModifyResult.Success = false;
                            _ModifyResult.FailMessage = "There were locks on relevant user credentials and/or function groups.";
                            return _ModifyResult;
                        }
                        else
                        {
                            bLocksObtained = true;
                        }
                    }
                }

                // New groups arrive here directly: change detection, conflict checks and locking
                // are skipped for them.
                UtilityFunctions.LogInfo("Door Group ID before saving is: " + _DoorGroupID.ToString());

                // The group row is saved first because an insert sets _DoorGroupID, which the door
                // rows and the access zone links written next depend on.
                if (!keepDoorGroupSame && !SaveDoorGroup(command))
                {
                    _ModifyResult.Success = false;
                    _ModifyResult.FailMessage = "Unable to save door group to database.";
                    return _ModifyResult;
                }

                // Doors are saved before access zones because SaveDoorGroupDoors assigns
                // DoorGroupDoorID to inserted doors, and ConstructAfterAccessZone only counts
                // doors whose id is above -1.
                if (!SaveDoorGroupDoors(command))
                {
                    _ModifyResult.Success = false;
                    _ModifyResult.FailMessage = "Unable to save door group doors to database.";
                    return _ModifyResult;
                }

                // Builds the zones the door list needs, reuses, modifies, creates or deletes
                // access zones, queues the downloads and ends the transaction batch.
                if (!SaveAccessZones(command))
                {
                    _ModifyResult.Success = false;
                    _ModifyResult.FailMessage = "Unable to save access zones to database.";
                    return _ModifyResult;
                }

                // Runs for new groups too, where ObtainLocks never ran; the unlock procedures are
                // then called for the fresh group id.
                ReleaseLocks(command);
                bLocksObtained = false;

                // Master door groups are only updated for a group that existed before this save.
                if (!_IsNew)
                {
                    MasterDoorGroupSupport.UpdateMasterDoorGroupOnDoorGroupChange(_DoorFunctions, _DoorGroupID, _DoorGroupName, false);
                }

                // Runs before CleanUp, which would otherwise replace _OriginalDoors with the saved
                // list and leave nothing to compare.
                LogDoorGroupDoorChanges();

                if (_IsNew)
                {
                    _DoorFunctions.VelocityClient.SendMessage("Added", "Door Group", _DoorGroupID.ToString(), _DoorGroupName, 1055);
                }
                else
                {
                    _DoorFunctions.VelocityClient.SendMessage("Modified", "Door Group", _DoorGroupID.ToString(), _DoorGroupName, 1057);
                }

                // Marks the group as saved and reloads the door list and _BeforeAccessZones from
                // the database, so the next UpdateDoorGroup compares against what was just
                // written.
                CleanUp(command);

                UtilityFunctions.LogInfo("Door Group '{0}' ID={1} saved.", _DoorGroupName, _DoorGroupID);
                _ModifyResult.Success = true;
                _ModifyResult.SuccessMessage = "Door Group [" + _DoorGroupID.ToString() + "] '" + _DoorGroupName + "' has been successfully saved.";
                return _ModifyResult;
            }
            catch (SqlException sqlEx)
            {
                // Same severity split as in Delete: class 20 and above is reported as a lost
                // connection, anything lower as a failed update.
                UtilityFunctions.LogError("A SqlException has occurred in DoorGroup.UpdateDoorGroup: {0}", sqlEx.Message);

                if (sqlEx.Class >= (byte)20)
                {
                    throw new VelocityException("Connection to Velocity database lost.");
                }
                else
                {
                    throw new VelocityException("Failed to update door group.");
                }
            }
            catch (DoorGroupValidationException dValEx)
            {
                throw dValEx;
            }
            catch (Exception ex)
            {
                // Other exceptions, including the wrapped ones from the private helpers, are
                // rethrown as VelocityException with the inner message appended.
                throw new VelocityException("An error has occurred: " + ex.Message);
            }
            finally
            {
                // Credential and function group locks are released on every exit while still held;
                // this method never takes the door group component lock, so none is released here.
                if (bLocksObtained)
                {
                    ReleaseLocks(command);
                }

                _DoorFunctions.ReleaseConnection(sqlCon);
            }
        }

        #endregion

        #region Private Methods

        private bool SaveDoorGroup(SqlCommand command)
        {
            UtilityFunctions.LogInfo("Saving door group '{0}'......", _DoorGroupName);

            try
            {
                command.CommandType = CommandType.StoredProcedure;

                if (_IsNew)
                {
                    command.Parameters.AddWithValue("@DoorGroupName", _DoorGroupName);
                    command.Parameters.AddWithValue("@Tag", _Tag.ToString());
                    command.Parameters.AddWithValue("@Alert", _Alert.ToString());
                    // @NewDGID is output only and @NewGUID is sent as an empty Guid in both
                    // directions; only @NewDGID is read back.
                    command.Parameters.AddWithValue("@NewDGID", 0).Direction = ParameterDirection.Output;
                    command.Parameters.AddWithValue("@NewGUID", Guid.Empty).Direction = ParameterDirection.InputOutput;
                    command.CommandText = "SL_DG_InsertDoorGroup";
                    command.ExecuteNonQuery();
                    // Parsed from text, so a missing output value fails to parse here and surfaces
                    // as the wrapped exception below.
                    _DoorGroupID = int.Parse(command.Parameters["@NewDGID"].Value.ToString());
                    command.Parameters.Clear();

                    UtilityFunctions.LogInfo("Door Group [" + _DoorGroupID.ToString() + "] '" + _DoorGroupName + "' has been added.");
                }
                else
                {
                    command.Parameters.AddWithValue("@DoorGroupName", _DoorGroupName);
                    command.Parameters.AddWithValue("@Tag", _Tag.ToString());
                    command.Parameters.AddWithValue("@Alert", _Alert.ToString());

                    // For VelocityServer._Version 7.4 or 7.5 the update procedure is called with a
                    // GUID in/out parameter, @V8ONLY set to 0 and the id as @DGID with output
                    // direction; for other versions the id goes in @DoorGroupID.
                    if (VelocityServer._Version == VelocityVersion.v7_5 || VelocityServer._Version == VelocityVersion.v7_4)
                    {
                        command.Parameters.AddWithValue("@GUID", Guid.Empty).Direction = ParameterDirection.InputOutput;
                        command.Parameters.AddWithValue("@V8ONLY", 0);
                        command.Parameters.AddWithValue("@DGID", _DoorGroupID).Direction = ParameterDirection.Output;
                    }
                    else
                    {
                        command.Parameters.AddWithValue("@DoorGroupID", _DoorGroupID);
                    }

                    command.CommandText = "SL_DG_UpdateDoorGroup";
                    command.ExecuteNonQuery();

                    UtilityFunctions.LogInfo("Door Group [{0}] '{1}' has been updated.", _DoorGroupID, _DoorGroupName);
                }

                command.Parameters.Clear();

                return true;
            }
            catch (Exception ex)
            {
                // Any failure is logged and rethrown as a plain Exception, so a SqlException from
                // here no longer matches UpdateDoorGroup's SqlException catch.
                UtilityFunctions.LogError("Exception has occurred in SaveDoorGroup: {0}", ex.Message);
                UtilityFunctions.LogError("SaveDoorGroup Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("SaveDoorGroup Exception Source: {0}", ex.Source);

                throw new Exception("An Exception has occurred in SaveDoorGroup: " + ex.Message);
            }
        }

        /// <summary>
        /// Writes the door list in two passes: first deletes rows for removed doors, then inserts
        /// new doors and updates the time zone of existing ones. Each door's time zone is first
        /// synchronised to its controller; a door whose time zone cannot be synchronised is skipped
        /// with a log entry and the method still returns true.
        /// </summary>
        private bool SaveDoorGroupDoors(SqlCommand command)
        {
            UtilityFunctions.LogInfo("Saving door group doors...");

            try
            {
                /*Deletes*/
                for (int idx = 0; idx < _DeleteDoors.Count; idx++)
                {
                    // Doors that were never written have no row, so only removed doors with IsNew
                    // false produce a delete, keyed by reader and group.
                    if (!_DeleteDoors[idx].IsNew)
                    {
                        command.CommandText = "sp_dgDeleteDoorGroupDoor";
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@ReaderID", _DeleteDoors[idx].Reader.ReaderID);
                        command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                    }
                }

                // One builder is reused for every insert and emptied after each command text is
                // taken from it.
                StringBuilder sb = new StringBuilder();

                /*Adds and Modifies*/
                for (int idx = 0; idx < _Doors.Count; idx++)
                {
                    // New doors are inserted only after TimeZoneSupport.SyncTZToController
                    // succeeds for their controller and time zone.
                    if (_Doors[idx].IsNew)
                    {
                        //Download time zones to new doors
                        if (TimeZoneSupport.SyncTZToController(_DoorFunctions, _Doors[idx].Reader.ControllerID, _Doors[idx].TimeZone.TimeZoneID, 255))
                        {
                            // SET NOCOUNT ON keeps the INSERT from producing a row count message,
                            // and SELECT @@IDENTITY returns the new key, which ExecuteScalar reads
                            // as the first column of the first row. The values are the door's
                            // integers formatted into the text, for example VALUES (12, 3, 40, 2,
                            // 7).
                            sb.AppendLine("SET NOCOUNT ON");
                            sb.AppendLine("INSERT INTO  DoorGroupDoors (DoorGroupID, ControllerID, ReaderID, ReaderIndex, GenericTimeZoneID)");
                            sb.AppendFormat("VALUES ({0}, {1}, ", _DoorGroupID, _Doors[idx].Reader.ControllerID);
                            sb.AppendFormat("{0}, {1}, {2})", _Doors[idx].Reader.ReaderID, _Doors[idx].Reader.ReaderIndex, _Doors[idx].TimeZone.TimeZoneID).AppendLine();
                            sb.Append("SELECT @@IDENTITY as DoorGroupDoorId SET NOCOUNT OFF");
                            command.CommandText = sb.ToString();
                            command.CommandType = CommandType.Text;
                            sb.Length = 0;

                            // Storing the new id makes the door count in ConstructAfterAccessZone,
                            // which skips doors with an id of -1 or below.
                            _Doors[idx].DoorGroupDoorID = int.Parse(command.ExecuteScalar().ToString());
                        }
                        else
                        {
                            // The skipped door keeps its previous DoorGroupDoorID and stays in
                            // _Doors; CleanUp later reloads the list from the database, where it
                            // has no row.
                            UtilityFunctions.LogWarn("{0} cannot be added since {1} cannot be downloaded to Controller ID [{2}].", _Doors[idx].Reader.ReaderName, _Doors[idx].TimeZone.Name, _Doors[idx].Reader.ControllerID);
                        }
                    }
                    else
                    {
                        //Download the time zones if need be.
                        if (TimeZoneSupport.SyncTZToController(_DoorFunctions, _Doors[idx].Reader.ControllerID, _Doors[idx].TimeZone.TimeZoneID, 255))
                        {
                            // Existing rows are located by reader id and the door's own
                            // DoorGroupID and given the door's current generic time zone.
                            command.CommandText = "sp_dgUpdateDoorGroupDoors";
                            command.CommandType = CommandType.StoredProcedure;
                            command.Parameters.AddWithValue("@GenericTimeZoneID", _Doors[idx].TimeZone.TimeZoneID);
                            command.Parameters.AddWithValue("@ReaderID", _Doors[idx].Reader.ReaderID);
                            command.Parameters.AddWithValue("@DGID", _Doors[idx].DoorGroupID);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();
                        }
                        else
                        {
                            // A failed sync leaves the existing row unchanged; it is logged both
                            // as info and as error.
                            UtilityFunctions.LogInfo("{0} cannot be added since {1} cannot be downloaded.", _Doors[idx].Reader.ReaderName, _Doors[idx].TimeZone.Name);
                            UtilityFunctions.LogError("{0} cannot be added since {1} cannot be downloaded to Controller ID [{2}].", _Doors[idx].Reader.ReaderName, _Doors[idx].TimeZone.Name, _Doors[idx].Reader.ControllerID);
                        }
                    }
                }

                UtilityFunctions.LogInfo("Door Group Doors saved.");

                return true;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in SaveDoorGroupDoors: {0}", ex.Message);
                UtilityFunctions.LogError("SaveDoorGroupDoors Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("SaveDoorGroupDoors Exception Source: {0}", ex.Source);

                throw new Exception("Exception has occurred in SaveDoorGroupDoors: " + ex.Message);
            }
        }

        /// <summary>
        /// Turns the door list into one access zone per controller and reconciles it with
        /// _BeforeAccessZones. For each after zone it tries, in order: an identical before zone, a
        /// zone the database returns for the same settings, a before zone on the same controller
        /// that no other door group uses (modified in place), and finally a fresh unused zone. Then
        /// before zones whose id no after zone took over are unlinked and, when no other group uses
        /// them, deleted. Credential and function group changes run only for groups that existed
        /// before, and all queued transactions are ended as one batch.
        /// </summary>
        private bool SaveAccessZones(SqlCommand command)
        {
            UtilityFunctions.LogInfo("Saving access zones...");

            // The after zones are rebuilt from the saved doors; ResetResults emptied the list at
            // the start of UpdateDoorGroup, so nothing from an earlier run remains.
            if (!ConstructAfterAccessZone(command)) return false;

            // Counts of -1 stand for an empty list and make the loops below run zero times, the
            // same as 0. With before zones but no after zones, iAfterCount is -1, so the deletion
            // loop finds no match (0 >= -1) for every before zone and removes all of them.
            int iBeforeCount = -1;
            int iAfterCount = -1;

            if (_BeforeAccessZones.Count != 0 || _AfterAccessZones.Count != 0)
                iBeforeCount = _BeforeAccessZones.Count;
            if (_AfterAccessZones.Count != 0)
                iAfterCount = _AfterAccessZones.Count;

            try
            {
                int iMatch = 0;
                bool bMatch = true;
                bool bAZNotUsed = false;
                bool bAZNotUsedAnyDG = false;

                for (int idx = 0; idx < iAfterCount; idx++)
                {
                    command.CommandText = "SL_FetchControllerName";
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@ControllerID", _AfterAccessZones[idx].ControllerID);
                    // The controller name is fetched only for the log line.
                    UtilityFunctions.LogInfo("Downloading access zone and credentials/function groups to controller '{0}'......", command.ExecuteScalar());
                    command.Parameters.Clear();

                    iMatch = 0;

                    // iMatch counts before zones passed over, so when the loop breaks it holds the
                    // matching position, and when it runs out it equals iBeforeCount. Example:
                    // before zones on controllers 5 and 7 and an after zone for controller 7 with
                    // identical settings: the first compare fails, iMatch becomes 1, the second
                    // matches and the break leaves iMatch at 1.
                    for (int i = 0; i < iBeforeCount; i++)
                    {
                        bMatch = true;

                        // A before zone matches only if all sixteen reader time zone slots are
                        // equal; controller, Tag and Alert are compared after this chain.
                        if (_BeforeAccessZones[i].Reader1TZ != _AfterAccessZones[idx].Reader1TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader1TZ != _AfterAccessZones[idx].Reader1TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader2TZ != _AfterAccessZones[idx].Reader2TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader3TZ != _AfterAccessZones[idx].Reader3TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader4TZ != _AfterAccessZones[idx].Reader4TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader5TZ != _AfterAccessZones[idx].Reader5TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader6TZ != _AfterAccessZones[idx].Reader6TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader7TZ != _AfterAccessZones[idx].Reader7TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader8TZ != _AfterAccessZones[idx].Reader8TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader9TZ != _AfterAccessZones[idx].Reader9TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader10TZ != _AfterAccessZones[idx].Reader10TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader11TZ != _AfterAccessZones[idx].Reader11TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader12TZ != _AfterAccessZones[idx].Reader12TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader13TZ != _AfterAccessZones[idx].Reader13TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader14TZ != _AfterAccessZones[idx].Reader14TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader15TZ != _AfterAccessZones[idx].Reader15TZ)
                        {
                            bMatch = false;
                        }
                        else if (_BeforeAccessZones[i].Reader16TZ != _AfterAccessZones[idx].Reader16TZ)
                        {
                            bMatch = false;
                        }

                        //Match found at before index "iMatch"
                        if (bMatch && _BeforeAccessZones[i].ControllerID == _AfterAccessZones[idx].ControllerID
                            && _BeforeAccessZones[i].Tag == _AfterAccessZones[idx].Tag
                            && _BeforeAccessZones[i].Alert == _AfterAccessZones[idx].Alert)
                        {
                            break;
                        }
                        iMatch++;
                    }

                    // Identical zone found: the after zone takes over its id and index, the
                    // existing door group link stays, and no controller download or credential
                    // change is queued.
                    if (iMatch < iBeforeCount)
                    {
                        _AfterAccessZones[idx].AccessZoneID = _BeforeAccessZones[iMatch].AccessZoneID;
                        _AfterAccessZones[idx].AccessZoneIndex = _BeforeAccessZones[iMatch].AccessZoneIndex;
                        UtilityFunctions.LogInfo("No change required for Access Zone ID - {0}", _BeforeAccessZones[iMatch].AccessZoneID);
                    }
                    else
                    {
                        //Try get an unused access zone on same controller
                        command.CommandText = "sp_dgFetchAccessZoneIDandIndex";
                        // Second choice: ask the database for a zone on this controller with the
                        // same slots, Tag and Alert. Only the first row returned is used.
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@ControllerID", _AfterAccessZones[idx].ControllerID);
                        command.Parameters.AddWithValue("@R1TZ", _AfterAccessZones[idx].Reader1TZ);
                        command.Parameters.AddWithValue("@R2TZ", _AfterAccessZones[idx].Reader2TZ);
                        command.Parameters.AddWithValue("@R3TZ", _AfterAccessZones[idx].Reader3TZ);
                        command.Parameters.AddWithValue("@R4TZ", _AfterAccessZones[idx].Reader4TZ);
                        command.Parameters.AddWithValue("@R5TZ", _AfterAccessZones[idx].Reader5TZ);
                        command.Parameters.AddWithValue("@R6TZ", _AfterAccessZones[idx].Reader6TZ);
                        command.Parameters.AddWithValue("@R7TZ", _AfterAccessZones[idx].Reader7TZ);
                        command.Parameters.AddWithValue("@R8TZ", _AfterAccessZones[idx].Reader8TZ);
                        command.Parameters.AddWithValue("@R9TZ", _AfterAccessZones[idx].Reader9TZ);
                        command.Parameters.AddWithValue("@R10TZ", _AfterAccessZones[idx].Reader10TZ);
                        command.Parameters.AddWithValue("@R11TZ", _AfterAccessZones[idx].Reader11TZ);
                        command.Parameters.AddWithValue("@R12TZ", _AfterAccessZones[idx].Reader12TZ);
                        command.Parameters.AddWithValue("@R13TZ", _AfterAccessZones[idx].Reader13TZ);
                        command.Parameters.AddWithValue("@R14TZ", _AfterAccessZones[idx].Reader14TZ);
                        command.Parameters.AddWithValue("@R15TZ", _AfterAccessZones[idx].Reader15TZ);
                        command.Parameters.AddWithValue("@R16TZ", _AfterAccessZones[idx].Reader16TZ);
                        command.Parameters.AddWithValue("@Tag", _AfterAccessZones[idx].Tag);
                        command.Parameters.AddWithValue("@Alert", _AfterAccessZones[idx].Alert);

                        SqlDataReader reader = command.ExecuteReader();
                        command.Parameters.Clear();

                        if (reader.HasRows)
                        {
                            while (reader.Read())
                            {
                                _AfterAccessZones[idx].AccessZoneID = int.Parse(reader["AccessZoneID"].ToString());
                                _AfterAccessZones[idx].AccessZoneIndex = int.Parse(reader["AccessZoneIndex"].ToString());

                                break;
                            }
                            reader.Close();

                            // The group is linked to the returned zone and, for an existing group,
                            // its credentials and function groups are added or rezoned for it; no
                            // access zone download is queued on this path.
                            CreateDoorGroupsToAccessZones(command, _DoorGroupID, _AfterAccessZones[idx].AccessZoneID);
                            if (!_IsNew)
                            {
                                UpdateUserCredentialAndFunctionGroup(command, _AfterAccessZones[idx]);
                            }
                            continue;
                        }
                        reader.Close();

                        // Third choice: a before zone on the same controller for which
                        // sp_dgFetchAZusedbyOtherDG returns no rows. The loop stops at the first
                        // such zone, leaving oAfterAZ pointing at it; despite its name, oAfterAZ
                        // holds an entry of _BeforeAccessZones.
                        bAZNotUsed = false;
                        //Only try to modify existing access zone if there is atleast one record
                        AccessZone oAfterAZ = null;
                        for (iMatch = 0; iMatch < iBeforeCount; iMatch++)
                        {
                            oAfterAZ = _BeforeAccessZones[iMatch];
                            if (oAfterAZ.ControllerID == _AfterAccessZones[idx].ControllerID)
                            {
                                command.CommandText = "sp_dgFetchAZusedbyOtherDG";
                                command.CommandType = CommandType.StoredProcedure;
                                command.Parameters.AddWithValue("@AZID", oAfterAZ.AccessZoneID);
                                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                                reader = command.ExecuteReader();
                                command.Parameters.Clear();
                                bAZNotUsed = !reader.HasRows;
                                reader.Close();

                                if (bAZNotUsed) break;
                            }
                        }

                        //Modify existing access zone
                        if (bAZNotUsed)
                        {
                            // The chosen before zone is rewritten in place with the new slots, Tag
                            // and Alert, keeps its id and index, and a download of it is queued.
                            // Its link to the group already exists, and no credential or function
                            // group update is issued on this path.
                            ChangeControllerStdAccessZones(command, oAfterAZ, _AfterAccessZones[idx]);
                            _AfterAccessZones[idx].AccessZoneID = oAfterAZ.AccessZoneID;
                            _AfterAccessZones[idx].AccessZoneIndex = oAfterAZ.AccessZoneIndex;
                            DownloadAccessZone(_AfterAccessZones[idx].ControllerID, _AfterAccessZones[idx].AccessZoneID);

                            UtilityFunctions.LogInfo("Modified existing Access Zone - {0}", oAfterAZ.AccessZoneID);
                        }
                        else
                        {
                            //Create new access zone
                            int iIndex = _AfterAccessZones[idx].AccessZoneIndex;
                            // Last choice: CreateAccessZone takes the zone
                            // sp_dgFetchFirstNotUsedAccessZonebyController returns for the
                            // controller, writes the settings into it and returns its id and
                            // index; it throws when the procedure returns nothing.
                            int iAZID = CreateAccessZone(command, _AfterAccessZones[idx], ref iIndex);
                            _AfterAccessZones[idx].AccessZoneID = iAZID;
                            _AfterAccessZones[idx].AccessZoneIndex = iIndex;
                            // The download is queued before the id is tested, so it is queued for
                            // whatever id CreateAccessZone returned.
                            DownloadAccessZone(_AfterAccessZones[idx].ControllerID, _AfterAccessZones[idx].AccessZoneID);

                            if (iAZID > 0)
                            {
                                UtilityFunctions.LogInfo("Created new Access Zone ID [{0}]", iAZID);

                                CreateDoorGroupsToAccessZones(command, _DoorGroupID, _AfterAccessZones[idx].AccessZoneID);
                                if (!_IsNew)
                                {
                                    UpdateUserCredentialAndFunctionGroup(command, _AfterAccessZones[idx]);
                                }
                            }
                            else
                            {
                                UtilityFunctions.LogInfo("Unable to create an AccessZone");
                            }
                        }
                    }
                }
                /*Deleting old door to access zones*/
                for (int idx = 0; idx < iBeforeCount; idx++)
                {
                    // Second pass: a before zone whose id no after zone took over is no longer
                    // used by this group. iMatch reaches iAfterCount when none matches; with
                    // iAfterCount -1 the inner loop never runs and 0 >= -1 holds.
                    iMatch = 0;
                    for (int i = 0; i < iAfterCount; i++)
                    {
                        //found a match
                        if (_AfterAccessZones[i].AccessZoneID == _BeforeAccessZones[idx].AccessZoneID)
                        {
                            break;
                        }
                        iMatch++;
                    }

                    //no match found on original door access zone
                    if (iMatch >= iAfterCount)
                    {
                        command.CommandType = CommandType.StoredProcedure;
                        command.CommandText = "SL_FetchControllerName";
                        command.Parameters.AddWithValue("@ControllerID", _BeforeAccessZones[idx].ControllerID);
                        object ObjectName = command.ExecuteScalar();

                        //Object name could be null due to not being able to find name of controller
                        if (ObjectName != null)
                        {
                            // SL_FetchControllerName yields null when the controller name cannot
                            // be found; the warning is then skipped and the removal still goes on.
                            UtilityFunctions.LogWarn("Deleting access zone and credentials/function groups from controller '{0}'.", ObjectName);
                        }

                        command.Parameters.Clear();

                        // The link between this group and the zone is removed before the zone
                        // itself is considered for deletion.
                        DeleteDoorGroupsToAccessZones(command, _BeforeAccessZones[idx].AccessZoneID);

                        // For an existing group, credentials and function groups are removed from
                        // the controller only when no after zone remains on that controller;
                        // DeleteUserCredentialAndFunctionGroup makes that test.
                        if (!_IsNew)
                        {
                            DeleteUserCredentialAndFunctionGroup(command, _BeforeAccessZones[idx]);
                        }

                        command.CommandType = CommandType.StoredProcedure;
                        command.CommandText = "sp_dgFetchAZusedbyOtherDG";
                        command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                        command.Parameters.AddWithValue("@AZID", _BeforeAccessZones[idx].AccessZoneID);
                        SqlDataReader reader = command.ExecuteReader();
                        command.Parameters.Clear();

                        // Rows from sp_dgFetchAZusedbyOtherDG mean another door group uses the
                        // zone; despite its name, bAZNotUsedAnyDG is true in that case. The zone
                        // is deleted and a download queued only when no rows come back.
                        bAZNotUsedAnyDG = reader.HasRows;
                        reader.Close();

                        //If the access zone is not used by any door group
                        if (!bAZNotUsedAnyDG)
                        {
                            DeleteAccessZone(command, _BeforeAccessZones[idx].AccessZoneID);
                            DownloadAccessZone(_BeforeAccessZones[idx].ControllerID, _BeforeAccessZones[idx].AccessZoneID);
                        }
                    }
                }

                //Update transactions
                if (_Transactions.Count > 0)
                {
                    // All transactions queued by this save, including those from the credential
                    // and function group helpers, are ended as one batch and the list is cleared.
                    _DoorFunctions.EndTransactionBatch(_Transactions);
                    _Transactions.Clear();
                }
                UtilityFunctions.LogInfo("Access Zones successfully saved.");
                return true;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in SaveAccessZones: {0}", ex.Message);
                UtilityFunctions.LogError("SaveAccessZones Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("SaveAccessZones Exception Source: {0}", ex.Source);

                throw new Exception("Exception has occurred in SaveAccessZones: " + ex.Message);
            }
        }

        /// <summary>
        /// Queues removal from the controllers of the credentials and function group entries that
        /// reach them through this group's access zones, then deletes the group's credential
        /// function rows and function group extension functions. Returns false, before changing
        /// anything, when ObtainLocks finds locked credentials or function groups; otherwise true
        /// or throws.
        /// </summary>
        private bool UpdateRelatedDoorGroupItems(SqlCommand command)
        {
            try
            {
                // The zone ids are read into a list and the reader closed before ObtainLocks
                // reuses the command.
                command.CommandText = "Select AccessZoneID from DoorGroupsToAccessZones where DoorGroupID = " + _DoorGroupID.ToString();
                command.CommandType = CommandType.Text;
                SqlDataReader reader = command.ExecuteReader();
                ArrayList azlist = new ArrayList();

                while (reader.Read())
                {
                    azlist.Add(reader["AccessZoneID"]);
                }

                reader.Close();

                if (!ObtainLocks(command)) return false;

                //Should Really Only Be One Access Zone For A Given Door Group
                for (int i = 0; i < azlist.Count; i++)
                {
                    // Each zone row gives a controller and the zone index there; they are
                    // collected first because the three DELETE helpers below run their own
                    // commands on the same connection.
                    command.CommandText = "sp_FetchControllerStdAccessZones";
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@AZID", azlist[i]);

                    reader = command.ExecuteReader();
                    command.Parameters.Clear();

                    List<int> iControllerId = new List<int>();
                    List<int> iAZIndex = new List<int>();

                    while (reader.Read())
                    {
                        iControllerId.Add(int.Parse(reader["ControllerID"].ToString()));
                        iAZIndex.Add(int.Parse(reader["AccessZoneIndex"].ToString()));
                    }
                    reader.Close();

                    // For every controller the group's credentials, its function group extensions
                    // and the credentials reached through function groups are queued for deletion;
                    // the helpers add their transaction ids to _Transactions, which Delete ends
                    // later.
                    for (int idx = 0; idx < iControllerId.Count; idx++)
                    {
                        UpdateUserCredentialsInDG(command, ModifyMethod.DELETE, iControllerId[idx], iAZIndex[idx]);
                        UpdateFunctionGroups(command, ModifyMethod.DELETE, iControllerId[idx], iAZIndex[idx]);
                        UpdateUserCredentialsInFG(command, ModifyMethod.DELETE, iControllerId[idx]);
                    }
                }

                // The database rows tying credentials and function group extensions to the group
                // are removed only after the controller deletions have been queued.
                command.CommandText = "SL_DeleteUserCredentialFunctionbyDG";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                command.CommandText = "SL_DeleteFunctionGroupExtensionFunctionsbyDG";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                return true;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in UpdateRelatedDoorGroupItems: {0}", ex.Message);
                UtilityFunctions.LogError("UpdateRelatedDoorGroupItems Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("UpdateRelatedDoorGroupItems Exception Source: {0}", ex.Source);

                throw new Exception("Exception has occurred in UpdateRelatedDoorGroupItems: " + ex.Message);
            }
        }

        /// <summary>
        /// Deletes the group row and any of its access zones that no other door group uses, queuing
        /// a download for each deleted zone. Returns true or throws.
        /// </summary>
        private bool DeleteDoorGroup(SqlCommand command)
        {
            try
            {
                //Initialize if not yet done for LogDoorGroupDoorChanges
                if (!_CollectionInit)
                {
                    InitializeDGDoorCollection();
                }

                command.CommandType = CommandType.Text;
                // The stored name replaces _DoorGroupName, so any unsaved rename is dropped and
                // the log entries and messages after deletion show the stored name. A missing row
                // yields null here and fails, which the catch wraps.
                command.CommandText = "SELECT DoorGroupName from DoorGroups where DoorGroupID = " + _DoorGroupID.ToString();
                _DoorGroupName = command.ExecuteScalar().ToString();

                command.CommandType = CommandType.StoredProcedure;
                // Controller and zone id are collected and the reader closed before the per-zone
                // queries run.
                command.CommandText = "sp_FetchDoorGroupAccessZones";
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                List<AccessZone> lstAccessZones = new List<AccessZone>();
                SqlDataReader reader = command.ExecuteReader();

                command.Parameters.Clear();

                while (reader.Read())
                {
                    AccessZone iaz = new AccessZone();
                    iaz.ControllerID = int.Parse(reader["ControllerID"].ToString());
                    iaz.AccessZoneID = int.Parse(reader["AccessZoneID"].ToString());
                    lstAccessZones.Add(iaz);
                }

                reader.Close();

                for (int idx = 0; idx < lstAccessZones.Count; idx++)
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.CommandText = "sp_dgFetchAZusedbyOtherDG";
                    command.Parameters.AddWithValue("@AZID", lstAccessZones[idx].AccessZoneID);
                    command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                    reader = command.ExecuteReader();
                    command.Parameters.Clear();

                    // As in SaveAccessZones, rows mean another door group still uses the zone, so
                    // only a zone without rows is deleted and downloaded.
                    bool bAZNotUsedAnyDG = reader.HasRows;
                    reader.Close();

                    if (!bAZNotUsedAnyDG)
                    {
                        DeleteAccessZone(command, lstAccessZones[idx].AccessZoneID);
                        DownloadAccessZone(lstAccessZones[idx].ControllerID, lstAccessZones[idx].AccessZoneID);
                    }
                }

                command.CommandType = CommandType.StoredProcedure;
                // The group row is deleted last, after its zones have been handled.
                command.CommandText = "sp_DeleteDoorGroup";
                command.Parameters.AddWithValue("@DoorGroupID", _DoorGroupID);

                command.ExecuteNonQuery();
                command.Parameters.Clear();
                return true;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in DeleteDoorGroup: {0}", ex.Message);
                UtilityFunctions.LogError("DeleteDoorGroup Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("DeleteDoorGroup Exception Source: {0}", ex.Source);

                throw new Exception("Exception has occurred in DeleteDoorGroup: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the object to the new-group state after a delete: id -1, _IsNew true, name
        /// empty, Tag and Alert false, and _Doors, _DeleteDoors, the transactions and both zone
        /// lists emptied. _Security and _ModifyResult are kept, so the result just returned still
        /// shows the deletion message.
        /// </summary>
        private void DeleteCleanup()
        {
            _IsNew = true;
            _DoorGroupName = "";
            _DoorGroupID = -1;
            _Tag = false;
            _Alert = false;
            _CollectionInit = false;

            _Transactions.Clear();
            _DeleteDoors.Clear();
            _Doors.Clear();
            _AfterAccessZones.Clear();
            _BeforeAccessZones.Clear();
        }

        /// <summary>
        /// Run at the start of Delete and UpdateDoorGroup. _BeforeAccessZones is kept because it is
        /// the baseline the save compares against.
        /// </summary>
        private void ResetResults()
        {
            _Transactions.Clear();
            _AfterAccessZones.Clear();
            _ModifyResult.Success = false;
            _ModifyResult.SuccessMessage = "";
            _ModifyResult.FailMessage = "";
        }

        /// <summary>
        /// Called after a successful save while the connection is still open. The lists are emptied
        /// before reloading because InitializeDGDoorCollection and ConstructBeforeAccessZone append
        /// rather than replace; _CollectionInit stays true.
        /// </summary>
        private void CleanUp(SqlCommand command)
        {
            _IsNew = false;
            _Transactions.Clear();
            _Doors.Clear();
            _DeleteDoors.Clear();
            _OriginalDoors.Clear();
            _AfterAccessZones.Clear();
            _BeforeAccessZones.Clear();

            InitializeDGDoorCollection();
            ConstructBeforeAccessZone(command);
        }

        /// <summary>
        /// Throws DoorGroupValidationException 13004 for a blank or over-long name and 13005 when
        /// another door group or any master door group already uses it. Returns true otherwise.
        /// </summary>
        private bool ValidateDoorGroupName(SqlCommand command)
        {
            // Length is tested on the trimmed name, but the untrimmed name is what gets compared
            // and stored: '  Lobby  ' passes with length 5 and is checked and saved with its
            // spaces. Exactly 64 characters pass; 65 fail.
            if (DoorGroupName.Trim().Equals("") || DoorGroupName.Trim().Length > 64)
            {
                UtilityFunctions.LogWarn("Please enter a name no more than 64 characters for this Door Group.");
                throw new DoorGroupValidationException("Please enter a name no more than 64 characters for this Door Group.", 13004);
            }

            try
            {
                StringBuilder sb = new StringBuilder();
                // The group's own id is excluded so an unchanged name passes on update; for a new
                // group the filter compares against -1. Equality follows the database collation.
                sb.AppendLine("SELECT DoorGroupName FROM DoorGroups");
                sb.AppendLine("WHERE DoorGroupName = @DoorGroupName");
                sb.AppendFormat("AND DoorGroupID <> {0}", DoorGroupID);

                command.CommandType = CommandType.Text;
                command.CommandText = sb.ToString();
                command.Parameters.AddWithValue("@DoorGroupName", DoorGroupName);

                object ObjectName = command.ExecuteScalar();
                command.Parameters.Clear();

                sb.Length = 0;

                if (ObjectName != null)
                {
                    UtilityFunctions.LogWarn("The name: '{0}' is already in use. Please re-enter a unique name.", DoorGroupName);
                    throw new DoorGroupValidationException("The name: '" + DoorGroupName + "' is already in use. Please re-enter a unique name.", 13005);
                }

                // Door groups and master door groups share one name space: a master door group
                // with the same name also rejects it.
                sb.AppendLine("SELECT MasterDoorGroupName FROM MasterDoorGroups");
                sb.Append("WHERE MasterDoorGroupName = @DoorGroupName");

                command.CommandType = CommandType.Text;
                command.CommandText = sb.ToString();
                command.Parameters.AddWithValue("@DoorGroupName", DoorGroupName);

                object objMDGName = command.ExecuteScalar();
                command.Parameters.Clear();

                if (objMDGName != null)
                {
                    UtilityFunctions.LogWarn("A Master Door Group is using this name. Please re-enter a unique name.");
                    throw new DoorGroupValidationException("A Master Door Group is using this name. Please re-enter a unique name.", 13005);
                }

                return true;
            }
            catch (DoorGroupValidationException dValEx)
            {
                throw dValEx;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in ValidateDoorGroupName: {0}", ex.Message);
                UtilityFunctions.LogError("ValidateDoorGroupName Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ValidateDoorGroupName Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred while validating Door Group name: " + ex.Message);
            }
        }

        /// <summary>
        /// Reports whether the access zones must be rebuilt: true when a new door was added, a door
        /// was removed, a loaded door no longer has an identical entry in _Doors, or, for a group
        /// with doors, Tag or Alert differ from the stored row. Any exception is wrapped.
        /// </summary>
        private bool AccessZoneChanged(SqlCommand command)
        {
            try
            {
                bool oldTag = false;
                bool oldAlert = false;

                // The stored Tag and Alert are read first; only the first row is used, and both
                // stay false when none comes back.
                command.CommandText = "SELECT * FROM DOORGROUPS WHERE DoorGroupID = " + _DoorGroupID.ToString();
                command.CommandType = CommandType.Text;
                SqlDataReader reader = command.ExecuteReader();

                while (reader.Read())
                {
                    oldTag = bool.Parse(reader["Tag"].ToString());
                    oldAlert = bool.Parse(reader["Alert"].ToString());
                    break;
                }
                reader.Close();

                // Any unsaved door means a change.
                for (int idx = 0; idx < _Doors.Count; idx++)
                {
                    if (_Doors[idx].IsNew)
                    {
                        UtilityFunctions.LogInfo("Access Zone has changed, a new door group door was added.");
                        return true;
                    }
                }

                if (_DeleteDoors.Count > 0)
                {
                    UtilityFunctions.LogInfo("Access Zone has changed, {0} door group doors have been deleted.", _DeleteDoors.Count);
                    return true;
                }

                //Go through everything to see if something changed
                DoorGroupDoors dgDoors = new DoorGroupDoors(_DoorFunctions, _DoorGroupID);
                // Each door that DoorGroupDoors returns for this group is checked against the
                // working list with DoorGroupDoorIsEqual; one with no identical entry, for example
                // a door whose time zone was changed through UpdateDoorGroupDoor, means a change.
                IEnumerator oldEnum = dgDoors.GetEnumerator();
                bool bFoundDiff = false;
                while (oldEnum.MoveNext())
                {
                    DoorGroupDoor oldDoor = oldEnum.Current as DoorGroupDoor;
                    bFoundDiff = false;

                    for (int i = 0; i < _Doors.Count; i++)
                    {
                        //oldDoor is equal to something in our door list, don't need to look more
                        if (DoorGroupDoorIsEqual(oldDoor, _Doors[i]))
                        {
                            // bFoundDiff is set when an identical entry is found, so it means the
                            // opposite of its name; false after the loop means the door has no
                            // equal.
                            bFoundDiff = true;
                            break;
                        }
                    }

                    //Didn't find any difference in our door list to this old door
                    if (!bFoundDiff)
                    {
                        UtilityFunctions.LogInfo("Access Zone has changed, door group doors have been modified.");
                        return true;
                    }
                }

                // Tag and Alert live inside access zones, which are built only for doors, so a
                // group with no doors can toggle them without a zone rebuild. Example: zero doors
                // and Tag changed from False to True gives false, and UpdateDoorGroup just
                // rewrites the row.
                if (_Doors.Count > 0)
                {
                    if (oldTag != _Tag || oldAlert != _Alert)
                    {
                        UtilityFunctions.LogInfo("Access Zone has changed, the Tag or Alert for the door group has been modified.");
                        return true;
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in AccessZoneChanged: {0}", ex.Message);
                UtilityFunctions.LogError("AccessZoneChanged Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("AccessZoneChanged Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in AccessZoneChanged: " + ex.Message);
            }
        }

        /// <summary>
        /// Checks that every controller newly reached by the door list has enough free function
        /// group index slots for the function groups that reference this group. Throws 13007 when a
        /// controller falls short; returns true when there are no doors, no referencing function
        /// groups or no new controllers.
        /// </summary>
        private bool CheckNewControllersFGIndexSlotAvailability(SqlCommand command)
        {
            if (_Doors.Count == 0)
            {
                UtilityFunctions.LogInfo("No door group doors added, no need to check for function group index slot availability.");
                return true;
            }

            try
            {
                // The controllers the group reaches now are those of its linked access zones,
                // found by joining the group links to controllerstdaccesszones.
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("Select ControllerID from DoorGroupsToAccessZones");
                sb.AppendLine("inner join controllerstdaccesszones on DoorGroupsToAccessZones.AccessZoneID = controllerstdaccesszones.AccessZoneID");
                sb.AppendFormat("Where DoorGroupID = {0}", _DoorGroupID);

                command.CommandText = sb.ToString();
                command.CommandType = CommandType.Text;
                sb.Length = 0;

                List<int> iCurrentlyInDG = new List<int>();
                List<int> iAddedToDG = new List<int>();

                SqlDataReader reader = command.ExecuteReader();
                while (reader.Read())
                {
                    iCurrentlyInDG.Add(int.Parse(reader["ControllerID"].ToString()));
                }

                reader.Close();

                //Get Functiongroups related to the Door group
                command.CommandText = "sp_FetchFunctionGroupbyDoorGroup";
                // Function groups that reference this group; their ids are kept as strings to
                // build the IN list below.
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                reader = command.ExecuteReader();

                List<string> FGIDs = new List<string>();
                while (reader.Read())
                {
                    FGIDs.Add(reader["FunctiongroupID"].ToString());
                }

                reader.Close();
                command.Parameters.Clear();

                if (FGIDs.Count == 0)
                {
                    UtilityFunctions.LogInfo("No function groups referencing this door group, no need to check for function group index slot availability.");
                    return true;
                }

                //Assuming foreach door does not have the same door group
                //Door Group Doors never expecting to have duplicates (controller's zone wise)
                for (int idx = 0; idx < _Doors.Count; idx++)
                {
                    // Distinct controllers of the working door list; a controller absent from the
                    // linked zones counts as new.
                    if (!iAddedToDG.Contains(_Doors[idx].Reader.ControllerID))
                    {
                        iAddedToDG.Add(_Doors[idx].Reader.ControllerID);
                    }
                }

                bool bFoundMatch = false;
                List<string> iControllersToCheck = new List<string>();

                //See if new controllers added
                for (int i = 0; i < iAddedToDG.Count; i++)
                {
                    bFoundMatch = false;

                    for (int j = 0; j < iCurrentlyInDG.Count; j++)
                    {
                        if (iAddedToDG[i] == iCurrentlyInDG[j])
                        {
                            bFoundMatch = true;
                            break;
                        }
                    }

                    if (!bFoundMatch)
                    {
                        iControllersToCheck.Add(iAddedToDG[i].ToString());
                    }
                }

                if (iControllersToCheck.Count == 0)
                {
                    UtilityFunctions.LogInfo("No new controllers added, no need to check for function group index slot availability.");
                    return true;
                }

                String[] Controllers = iControllersToCheck.ToArray();   //Newly added controllers
                String[] FGIDIn = FGIDs.ToArray();                      //Function groups related to the door group

                int TotalCount = 0;
                int ExistsCount = 0;

                //Check each controller to ensure that there is a FunctionGroupIndex left
                for (int i = 0; i < Controllers.Length; i++)
                {
                    // TotalCount is how many index slots the controller already uses; ExistsCount
                    // how many of those belong to this group's function groups.
                    command.CommandText = string.Format(@"SELECT Count(*) FROM FunctionGroupIDtoFGIndex WHERE ControllerID = {0}", Controllers[i]);
                    command.CommandType = CommandType.Text;
                    TotalCount = int.Parse(command.ExecuteScalar().ToString());

                    command.CommandText = string.Format(@"SELECT Count(*) FROM FunctionGroupIDtoFGIndex WHERE ControllerID = {0} AND FunctionGroupId in ({1})",
                                                        Controllers[i], string.Join(",", FGIDIn));
                    command.CommandType = CommandType.Text;
                    ExistsCount = int.Parse(command.ExecuteScalar().ToString());

                    //Function groups related to the door group that are not in use and if it exceeds 255 index
                    if ((255 - TotalCount) < ((FGIDIn.Length + 1) - ExistsCount))
                    {
                        // Thrown when the free slots (255 minus TotalCount) are fewer than the
                        // function groups still lacking a slot, plus one. Example: 4 function
                        // groups with 1 already mapped on the controller and 250 used: 5 free
                        // against 4 needed, so it passes; with 252 used, 3 free against 4, it
                        // throws.
                        UtilityFunctions.LogWarn("No Function Group Slot Index available for Controller ID [{0}].", Controllers[i]);
                        throw new DoorGroupValidationException("No Function Group Slot Index available for Controller ID [" + Controllers[i] + "].", 13007);
                    }
                }

                UtilityFunctions.LogInfo("Function Group slot index available for new controllers.");
                return true;
            }
            catch (DoorGroupValidationException dValEx)
            {
                throw dValEx;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in CheckNewControllersFGIndexSlotAvailability: {0}", ex.Message);
                UtilityFunctions.LogError("CheckNewControllersFGIndexSlotAvailability Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CheckNewControllersFGIndexSlotAvailability Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in CheckNewControllersFGIndexSlotAvailability: " + ex.Message);
            }
        }

        /// <summary>
        /// Asks two stored procedures for credentials and function groups whose functions conflict
        /// on the door list's controllers, logs each conflict with controller and function names,
        /// and throws 13006 for credential conflicts or 13008 for function group conflicts. Returns
        /// true only when both queries come back empty.
        /// </summary>
        private bool NoConflictingControllers(SqlCommand command)
        {
            if (_Doors.Count == 0)
            {
                UtilityFunctions.LogInfo("No door group door for this door group, no controller conflicts found.");
                return true;
            }

            List<string> iControllerList = new List<string>();

            // The controller list is built from distinct ids joined by commas, for example '3,8',
            // and passed as one string parameter.
            for (int idx = 0; idx < _Doors.Count; idx++)
            {
                if (!iControllerList.Contains(_Doors[idx].Reader.ControllerID.ToString()))
                {
                    iControllerList.Add(_Doors[idx].Reader.ControllerID.ToString());
                }
            }

            if (iControllerList.Count == 0)
            {
                UtilityFunctions.LogInfo("No controllers found for this door group, no controller conflicts found.");
                return true;
            }

            try
            {
                //Get Affected Controllers
                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "kek_FetchConflictingCredentialsControllersforDG";
                command.Parameters.AddWithValue("@DoorGroupId", _DoorGroupID);
                command.Parameters.AddWithValue("@DGControllerList", string.Join(",", iControllerList.ToArray()));
                SqlDataReader reader = command.ExecuteReader();
                // Whether conflicts exist is taken from HasRows before reading; the rows
                // themselves only feed the log.
                bool bCredError = reader.HasRows;

                List<CredentialConflict> lstCredentialConflicts = new List<CredentialConflict>();

                while (reader.Read())
                {
                    CredentialConflict oConflict = new CredentialConflict();
                    oConflict.CredentialID = int.Parse(reader["CredentialId"].ToString());
                    oConflict.ControllerID = int.Parse(reader["ControllerId"].ToString());
                    oConflict.FunctionIndex = int.Parse(reader["Function"].ToString());
                    lstCredentialConflicts.Add(oConflict);
                }
                reader.Close();
                command.Parameters.Clear();

                string sControllerName = "";
                string sFunction = "";
                string sFunctionCat = "";

                // The conflicts are read into a list and the reader closed first, because each
                // conflict needs two more queries on the same connection.
                for (int idx = 0; idx < lstCredentialConflicts.Count; idx++)
                {
                    sControllerName = "";
                    sFunction = "";
                    sFunctionCat = "";
                    //Get Controller Name and assign it as sControllerName
                    command.CommandType = CommandType.StoredProcedure;
                    command.CommandText = "sp_FetchController";
                    command.Parameters.AddWithValue("@ControllerID", lstCredentialConflicts[idx].ControllerID);
                    reader = command.ExecuteReader();
                    while (reader.Read())
                    {
                        sControllerName = reader["Controller_name"].ToString();
                    }
                    reader.Close();
                    command.Parameters.Clear();

                    // Looked up by function index alone; if several rows match, the last row's
                    // names are used. A customised name that is not blank wins over the default
                    // one, for both function and category.
                    command.CommandType = CommandType.Text;
                    command.CommandText = "SELECT * FROM view_hostuserfunctions WHERE FunctionIndex = " + lstCredentialConflicts[idx].FunctionIndex.ToString();
                    reader = command.ExecuteReader();

                    while (reader.Read())
                    {
                        if (reader["CustomizedFunctionName"].ToString().Trim().Equals(""))
                        {
                            sFunction = reader["FunctionName"].ToString();
                        }
                        else
                        {
                            sFunction = reader["CustomizedFunctionName"].ToString();
                        }

                        if (reader["CustomizedFunctionCategoryName"].ToString().Trim().Equals(""))
                        {
                            sFunctionCat = reader["FunctionCategoryName"].ToString();
                        }
                        else
                        {
                            sFunctionCat = reader["CustomizedFunctionCategoryName"].ToString();
                        }
                    }

                    reader.Close();

                    UtilityFunctions.LogWarn("Credential ID [" + lstCredentialConflicts[idx].CredentialID.ToString() + "] in Controller [" +
                        lstCredentialConflicts[idx].ControllerID.ToString() + "] '" + sControllerName + "' has conflicts for Function '" + sFunction + "' (Function Category = '" + sFunctionCat + "')");
                }

                // The same controller list is checked for function group conflicts; these rows
                // already carry the controller, function group and extension names.
                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "kek_FetchConflictingFunctionGroupControllersforDG";
                command.Parameters.AddWithValue("@DoorGroupId", _DoorGroupID);
                command.Parameters.AddWithValue("@DGControllerList", string.Join(",", iControllerList.ToArray()));
                reader = command.ExecuteReader();
                bool bFGError = reader.HasRows;

                while (reader.Read())
                {
                    sFunction = "";
                    sFunctionCat = "";

                    if (reader["CustomizedFunctionName"].ToString().Trim().Equals(""))
                    {
                        sFunction = reader["FunctionName"].ToString();
                    }
                    else
                    {
                        sFunction = reader["CustomizedFunctionName"].ToString();
                    }

                    if (reader["CustomizedFunctionCategoryName"].ToString().Trim().Equals(""))
                    {
                        sFunctionCat = reader["FunctionCategoryName"].ToString();
                    }
                    else
                    {
                        sFunctionCat = reader["CustomizedFunctionCategoryName"].ToString();
                    }

                    UtilityFunctions.LogWarn("Conflict in Controller '" + reader["Controller_name"].ToString() +
                         "' with Function '" + sFunction + "' (Function Category = '" + sFunctionCat + "') in Function Group '" +
                         reader["FunctionGroupName"].ToString() + "' (Extension = " + reader["Extension"].ToString() + ")");
                }

                reader.Close();
                command.Parameters.Clear();

                if (!bCredError && !bFGError)
                {
                    UtilityFunctions.LogInfo("No controller conflicts found for credentials and function groups.");
                    return true;
                }
                else
                {
                    // When both kinds of conflict exist, only the credential error is thrown,
                    // though both were logged.
                    if (bCredError)
                    {
                        throw new DoorGroupValidationException("Conflicting credentials were detected for Door Group '" + _DoorGroupName + "'.", 13006);
                    }
                    else
                    {
                        throw new DoorGroupValidationException("Conflicting function groups were detected for Door Group '" + _DoorGroupName + "'.", 13008);
                    }
                }
            }
            catch (DoorGroupValidationException dValEx)
            {
                throw dValEx;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in NoConflictingControllers: {0}", ex.Message);
                UtilityFunctions.LogError("NoConflictingControllers Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("NoConflictingControllers Exception Source: {0}", ex.Source);

                throw new Exception("An Exception has occurred in NoConflictingControllers: " + ex.Message);
            }
        }

        /// <summary>
        /// Lets MasterDoorGroupSupport decide whether master door groups can follow the change,
        /// given all controllers of the door list and the subset not covered by any before zone.
        /// Example: doors on controllers 3, 3 and 8 with a before zone on 3 give '3,8' and '8'.
        /// Returns true without asking when there are no doors.
        /// </summary>
        private bool CanUpdateMDG(int iDoorGroupId)
        {
            if (_Doors.Count == 0)
            {
                UtilityFunctions.LogInfo("No door group doors added, no need to check for master door group conflicts.");
                return true;
            }

            bool bFound = false;
            // -1 for an empty snapshot makes the inner loop run zero times, the same as 0, so
            // every controller is then added to the check list.
            int iBeforeCount = _BeforeAccessZones.Count;

            if (iBeforeCount == 0)
            {
                iBeforeCount = -1;
            }

            List<string> ControllerIdsToCheck = new List<string>();
            List<string> ControllersInDoors = new List<string>();

            //Compile list of controllers to be checked
            for (int idx = 0; idx < _Doors.Count; idx++)
            {
                if (!ControllersInDoors.Contains(_Doors[idx].Reader.ControllerID.ToString()))
                {
                    ControllersInDoors.Add(_Doors[idx].Reader.ControllerID.ToString());

                    bFound = false;
                    for (int i = 0; i < iBeforeCount; i++)
                    {
                        if (_BeforeAccessZones[i].ControllerID == _Doors[idx].Reader.ControllerID)
                        {
                            bFound = true;
                            break;
                        }
                    }

                    if (!bFound) ControllerIdsToCheck.Add(_Doors[idx].Reader.ControllerID.ToString());
                }
            }

            if (ControllersInDoors.Count == 0)
            {
                UtilityFunctions.LogInfo("No controllers found for door group, no need to check for master door group conflicts.");
                return true;
            }

            return MasterDoorGroupSupport.CanUpdateMDGWhenDoorGroupChanged(_DoorFunctions, iDoorGroupId, string.Join(",", ControllersInDoors.ToArray()),
                                                                                string.Join(",", ControllerIdsToCheck.ToArray()));
        }

        /// <summary>
        /// Two entries are equal when door id, reader id, reader address, BelongToDoor, reader
        /// index, controller and time zone id all match; the list position (Index) is not compared.
        /// </summary>
        private bool DoorGroupDoorIsEqual(DoorGroupDoor oOld, DoorGroupDoor oNew)
        {
            if (oOld.DoorGroupDoorID != oNew.DoorGroupDoorID) return false;

            if (oOld.Reader.ReaderID != oNew.Reader.ReaderID) return false;

            if (!oOld.Reader.Address.Equals(oNew.Reader.Address)) return false;

            if (oOld.Reader.BelongToDoor != oNew.Reader.BelongToDoor) return false;

            if (oOld.Reader.ReaderIndex != oNew.Reader.ReaderIndex) return false;

            if (oOld.Reader.ControllerID != oNew.Reader.ControllerID) return false;

            if (oOld.TimeZone.TimeZoneID != oNew.TimeZone.TimeZoneID) return false;

            return true;
        }

        //Construct BEFORE access zones
        private void ConstructBeforeAccessZone(SqlCommand command)
        {
            // Appends, without clearing, one AccessZone per controller row of each zone linked to
            // the group, including all sixteen reader time zone slots. Callers start from an empty
            // list: the loading constructor with a fresh one and CleanUp after clearing it. For a
            // group linked to no zone the list stays empty.
            try
            {
                command.CommandType = CommandType.Text;
                command.CommandText = string.Format(@"Select AccessZoneID from DoorGroupsToAccessZones where DoorGroupID = {0}", _DoorGroupID);
                ArrayList list = new ArrayList();

                SqlDataReader reader = command.ExecuteReader();

                while (reader.Read())
                {
                    list.Add(reader["AccessZoneID"]);
                }

                reader.Close();

                //Should Really Only Be One Access Zone For A Given Door Group
                for (int i = 0; i < list.Count; i++)
                {
                    // The parameter is added before the command type and text are switched; only
                    // its presence at execution matters. It is cleared right after ExecuteReader,
                    // since it has already been sent.
                    command.Parameters.AddWithValue("@AZID", list[i]);
                    command.CommandType = CommandType.StoredProcedure;

                    command.CommandText = "sp_FetchControllerStdAccessZones";
                    reader = command.ExecuteReader();

                    command.Parameters.Clear();

                    while (reader.Read())
                    {
                        AccessZone oaz = new AccessZone();
                        oaz.AccessZoneID = int.Parse(reader["AccessZoneID"].ToString());
                        oaz.AccessZoneIndex = int.Parse(reader["AccessZoneIndex"].ToString());
                        oaz.ControllerID = int.Parse(reader["ControllerID"].ToString());
                        oaz.AccessZoneName = reader["AccessZoneName"].ToString();
                        oaz.Tag = bool.Parse(reader["Tag"].ToString());
                        oaz.Alert = bool.Parse(reader["Alert"].ToString());
                        // bUsedByAnyDG comes from the procedure and is stored as UsedByDoorGroup;
                        // the slots are parsed as short, the same type SetReaderTZ writes.
                        oaz.UsedByDoorGroup = bool.Parse(reader["bUsedByAnyDG"].ToString());

                        oaz.Reader1TZ = short.Parse(reader["Reader1TZ"].ToString());
                        oaz.Reader2TZ = short.Parse(reader["Reader2TZ"].ToString());
                        oaz.Reader3TZ = short.Parse(reader["Reader3TZ"].ToString());
                        oaz.Reader4TZ = short.Parse(reader["Reader4TZ"].ToString());
                        oaz.Reader5TZ = short.Parse(reader["Reader5TZ"].ToString());
                        oaz.Reader6TZ = short.Parse(reader["Reader6TZ"].ToString());
                        oaz.Reader7TZ = short.Parse(reader["Reader7TZ"].ToString());
                        oaz.Reader8TZ = short.Parse(reader["Reader8TZ"].ToString());
                        oaz.Reader9TZ = short.Parse(reader["Reader9TZ"].ToString());
                        oaz.Reader10TZ = short.Parse(reader["Reader10TZ"].ToString());
                        oaz.Reader11TZ = short.Parse(reader["Reader11TZ"].ToString());
                        oaz.Reader12TZ = short.Parse(reader["Reader12TZ"].ToString());
                        oaz.Reader13TZ = short.Parse(reader["Reader13TZ"].ToString());
                        oaz.Reader14TZ = short.Parse(reader["Reader14TZ"].ToString());
                        oaz.Reader15TZ = short.Parse(reader["Reader15TZ"].ToString());
                        oaz.Reader16TZ = short.Parse(reader["Reader16TZ"].ToString());

                        _BeforeAccessZones.Add(oaz);
                    }
                    reader.Close();
                }
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in ConstructBeforeAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("ConstructBeforeAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ConstructBeforeAccessZone Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in ConstructBeforeAccessZone: " + ex.Message);
            }
        }

        //Construct AFTER access zone
        private bool ConstructAfterAccessZone(SqlCommand command)
        {
            // Builds one zone per controller reached by saved doors, with Tag and Alert from the
            // group and every slot 0, then puts each door's controller time zone index into the
            // slot named by its reader index. Example: doors on controller 4 at readers 1 and 3,
            // whose time zones map to indexes 2 and 5, give one zone for controller 4 with
            // Reader1TZ 2, Reader3TZ 5 and the rest 0. Returns true or throws.
            UtilityFunctions.LogInfo("Initializing After Access Zone array......");
            try
            {
                for (int idx = 0; idx < _Doors.Count; idx++)
                {
                    // Doors with an id of -1 or below, such as new doors whose insert was skipped,
                    // contribute nothing.
                    if (_Doors[idx].DoorGroupDoorID > -1)
                    {
                        //New Access Zone built to accomadate the controllerid
                        if (!ControllerExistsInAfterAccessZone(_Doors[idx].Reader.ControllerID))
                        {
                            // Zone id and index 0 are placeholders that SaveAccessZones replaces
                            // with a reused or newly assigned zone.
                            AccessZone oaz = new AccessZone();
                            oaz.AccessZoneIndex = 0;
                            oaz.AccessZoneID = 0;
                            oaz.Tag = _Tag;
                            oaz.Alert = _Alert;
                            oaz.ControllerID = _Doors[idx].Reader.ControllerID;
                            oaz.Reader1TZ = 0;
                            oaz.Reader2TZ = 0;
                            oaz.Reader3TZ = 0;
                            oaz.Reader4TZ = 0;
                            oaz.Reader5TZ = 0;
                            oaz.Reader6TZ = 0;
                            oaz.Reader7TZ = 0;
                            oaz.Reader8TZ = 0;
                            oaz.Reader9TZ = 0;
                            oaz.Reader10TZ = 0;
                            oaz.Reader11TZ = 0;
                            oaz.Reader12TZ = 0;
                            oaz.Reader13TZ = 0;
                            oaz.Reader14TZ = 0;
                            oaz.Reader15TZ = 0;
                            oaz.Reader16TZ = 0;

                            _AfterAccessZones.Add(oaz);
                        }
                        // The zone for this controller exists after the step above, so the lookup
                        // is expected to find it; -1 throws.
                        int iIndex = GetAfterAZIndexByControllerID(_Doors[idx].Reader.ControllerID);
                        if (iIndex == -1) throw new Exception("Unable to find After Access Zone Index.");

                        // The door's generic time zone is translated into the controller's own
                        // time zone index.
                        command.CommandText = "sp_FetchControllerTZIndex";
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@ControllerID", _Doors[idx].Reader.ControllerID);
                        command.Parameters.AddWithValue("@GenericTZID", _Doors[idx].TimeZone.TimeZoneID);
                        object objIndex = command.ExecuteScalar();
                        command.Parameters.Clear();

                        // If the controller has no index for that time zone, the slot stays 0 and
                        // only a warning is logged.
                        if (objIndex == null)
                        {
                            UtilityFunctions.LogWarn("Controller - {0}, Door - {1}, Time zone name - {2}, controller time zone index - NOT FOUND!",
                                _Doors[idx].Reader.ControllerID, _Doors[idx].Reader.DoorName, _Doors[idx].TimeZone.Name);
                        }
                        else
                        {
                            // The entry is copied out, changed by ref and stored back, which keeps
                            // the change whether AccessZone is a value type or a reference type.
                            AccessZone tempZone = _AfterAccessZones[iIndex];

                            SetReaderTZ(ref tempZone, _Doors[idx].Reader.ReaderIndex, short.Parse(objIndex.ToString()));
                            _AfterAccessZones[iIndex] = tempZone;
                        }
                    }
                }

                UtilityFunctions.LogInfo("After Access Zone array initialized.");

                return true;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in ConstructAfterAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("ConstructAfterAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ConstructAfterAccessZone Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in ConstructAfterAccessZone: " + ex.Message);
            }
        }

        /// <summary>
        /// Linear scan; the list holds at most one zone per controller, since
        /// ConstructAfterAccessZone adds one only when this returns false.
        /// </summary>
        private bool ControllerExistsInAfterAccessZone(int iControllerId)
        {
            for (int idx = 0; idx < _AfterAccessZones.Count; idx++)
            {
                //Found corresponding controller id
                if (iControllerId == _AfterAccessZones[idx].ControllerID)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Returns the position of the first zone for the controller, or -1.
        /// </summary>
        private int GetAfterAZIndexByControllerID(int iControllerId)
        {
            for (int idx = 0; idx < _AfterAccessZones.Count; idx++)
            {
                if (iControllerId == _AfterAccessZones[idx].ControllerID)
                {
                    return idx;
                }
            }
            return -1;
        }

        /// <summary>
        /// Reader indexes 1 to 16 select the matching slot; any other index leaves the zone
        /// unchanged without error.
        /// </summary>
        private void SetReaderTZ(ref AccessZone oAccessZone, int iReaderIndex, short iTimeZoneIndex)
        {
            switch (iReaderIndex)
            {
                case 1:
                    oAccessZone.Reader1TZ = iTimeZoneIndex;
                    break;
                case 2:
                    oAccessZone.Reader2TZ = iTimeZoneIndex;
                    break;
                case 3:
                    oAccessZone.Reader3TZ = iTimeZoneIndex;
                    break;
                case 4:
                    oAccessZone.Reader4TZ = iTimeZoneIndex;
                    break;
                case 5:
                    oAccessZone.Reader5TZ = iTimeZoneIndex;
                    break;
                case 6:
                    oAccessZone.Reader6TZ = iTimeZoneIndex;
                    break;
                case 7:
                    oAccessZone.Reader7TZ = iTimeZoneIndex;
                    break;
                case 8:
                    oAccessZone.Reader8TZ = iTimeZoneIndex;
                    break;
                case 9:
                    oAccessZone.Reader9TZ = iTimeZoneIndex;
                    break;
                case 10:
                    oAccessZone.Reader10TZ = iTimeZoneIndex;
                    break;
                case 11:
                    oAccessZone.Reader11TZ = iTimeZoneIndex;
                    break;
                case 12:
                    oAccessZone.Reader12TZ = iTimeZoneIndex;
                    break;
                case 13:
                    oAccessZone.Reader13TZ = iTimeZoneIndex;
                    break;
                case 14:
                    oAccessZone.Reader14TZ = iTimeZoneIndex;
                    break;
                case 15:
                    oAccessZone.Reader15TZ = iTimeZoneIndex;
                    break;
                case 16:
                    oAccessZone.Reader16TZ = iTimeZoneIndex;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Takes the first zone sp_dgFetchFirstNotUsedAccessZonebyController returns for the
        /// controller, writes the given slots, Tag and Alert into it, and returns its id with the
        /// zone index through iReturnAZIndex. iReturnAZIndex changes only on success.
        /// </summary>
        private int CreateAccessZone(SqlCommand command, AccessZone oAZ, ref int iReturnAZIndex)
        {
            try
            {
                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "sp_dgFetchFirstNotUsedAccessZonebyController";
                command.Parameters.AddWithValue("@ControllerID", oAZ.ControllerID);

                bool bAZIDFound = false;
                int iAZId = -1;
                int iAZIndex = iReturnAZIndex;

                SqlDataReader reader = command.ExecuteReader();

                while (reader.Read())
                {
                    iAZId = int.Parse(reader["AccessZoneID"].ToString());
                    iAZIndex = int.Parse(reader["AccessZoneIndex"].ToString());
                    bAZIDFound = true;
                    break;
                }

                reader.Close();
                command.Parameters.Clear();

                // A controller with no unused zone ends the whole save with an exception here.
                if (!bAZIDFound) throw new Exception("Cannot create anymore access zones.");

                command.CommandType = CommandType.StoredProcedure;
                // The controller is not passed; the zone picked already belongs to it.
                command.CommandText = "sp_dgCreateAccessZone";
                command.Parameters.AddWithValue("@AZID", iAZId);
                command.Parameters.AddWithValue("@R1TZ", oAZ.Reader1TZ);
                command.Parameters.AddWithValue("@R2TZ", oAZ.Reader2TZ);
                command.Parameters.AddWithValue("@R3TZ", oAZ.Reader3TZ);
                command.Parameters.AddWithValue("@R4TZ", oAZ.Reader4TZ);
                command.Parameters.AddWithValue("@R5TZ", oAZ.Reader5TZ);
                command.Parameters.AddWithValue("@R6TZ", oAZ.Reader6TZ);
                command.Parameters.AddWithValue("@R7TZ", oAZ.Reader7TZ);
                command.Parameters.AddWithValue("@R8TZ", oAZ.Reader8TZ);
                command.Parameters.AddWithValue("@R9TZ", oAZ.Reader9TZ);
                command.Parameters.AddWithValue("@R10TZ", oAZ.Reader10TZ);
                command.Parameters.AddWithValue("@R11TZ", oAZ.Reader11TZ);
                command.Parameters.AddWithValue("@R12TZ", oAZ.Reader12TZ);
                command.Parameters.AddWithValue("@R13TZ", oAZ.Reader13TZ);
                command.Parameters.AddWithValue("@R14TZ", oAZ.Reader14TZ);
                command.Parameters.AddWithValue("@R15TZ", oAZ.Reader15TZ);
                command.Parameters.AddWithValue("@R16TZ", oAZ.Reader16TZ);
                command.Parameters.AddWithValue("@Tag", oAZ.Tag);
                command.Parameters.AddWithValue("@Alert", oAZ.Alert);

                command.ExecuteNonQuery();
                command.Parameters.Clear();

                iReturnAZIndex = iAZIndex;
                return iAZId;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in CreateAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("CreateAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CreateAccessZone Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in CreateAccessZone: " + ex.Message);
            }
        }

        /// <summary>
        /// Links the group to one zone and logs it; errors are logged and wrapped like the other
        /// helpers.
        /// </summary>
        private void CreateDoorGroupsToAccessZones(SqlCommand command, int iDoorGroupId, int iAccessZoneId)
        {
            try
            {
                command.CommandText = "sp_dgCreateDoorGroupsToAccessZones";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DoorGroupID", iDoorGroupId);
                command.Parameters.AddWithValue("@AccessZoneID", iAccessZoneId);
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                UtilityFunctions.LogInfo("Access Zone ID [{0}] added to Door Group '{1}'.", iAccessZoneId, _DoorGroupName);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in CreateDoorGroupsToAccessZones: {0}", ex.Message);
                UtilityFunctions.LogError("CreateDoorGroupsToAccessZones Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CreateDoorGroupsToAccessZones Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in CreateDoorGroupsToAccessZones: " + ex.Message);
            }
        }

        /// <summary>
        /// Removes this group's link to one zone; the zone itself is left for DeleteAccessZone.
        /// </summary>
        private void DeleteDoorGroupsToAccessZones(SqlCommand command, int iAccessZoneId)
        {
            try
            {
                command.CommandText = "sp_dgDeleteDoorGroupsToAccessZones";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DoorGroupID", _DoorGroupID);
                command.Parameters.AddWithValue("@AccessZoneID", iAccessZoneId);
                command.ExecuteNonQuery();
                command.Parameters.Clear();
                UtilityFunctions.LogInfo("Door Group ID [{0}] to Access Zone ID [{1}] deleted.", _DoorGroupID, iAccessZoneId);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in DeleteDoorGroupsToAccessZones: {0}", ex.Message);
                UtilityFunctions.LogError("DeleteDoorGroupsToAccessZones Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("DeleteDoorGroupsToAccessZones Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in DeleteDoorGroupsToAccessZones: " + ex.Message);
            }
        }

        /// <summary>
        /// Deletes the zone row through sp_dgDeleteAccessZone; its callers follow it with
        /// DownloadAccessZone for the same controller and zone.
        /// </summary>
        private void DeleteAccessZone(SqlCommand command, int iAccessZoneId)
        {
            try
            {
                command.CommandText = "sp_dgDeleteAccessZone";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@AccessZoneID", iAccessZoneId);
                command.ExecuteNonQuery();
                command.Parameters.Clear();
                UtilityFunctions.LogInfo("Access Zone ID [{0}] has been deleted (RESET).", iAccessZoneId);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in DeleteAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("DeleteAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("DeleteAccessZone Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in DeleteAccessZone: " + ex.Message);
            }
        }

        /// <summary>
        /// Rewrites an existing zone, keeping oBeforeAZ's id, with oAfterAZ's controller, sixteen
        /// slots, Tag and Alert. SaveAccessZones calls it only with two zones on the same
        /// controller.
        /// </summary>
        private void ChangeControllerStdAccessZones(SqlCommand command, AccessZone oBeforeAZ, AccessZone oAfterAZ)
        {
            try
            {
                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "sp_dgUpdateAccessZone";
                command.Parameters.AddWithValue("@AZID", oBeforeAZ.AccessZoneID);
                command.Parameters.AddWithValue("@ControllerID", oAfterAZ.ControllerID);
                command.Parameters.AddWithValue("@R1TZ", oAfterAZ.Reader1TZ);
                command.Parameters.AddWithValue("@R2TZ", oAfterAZ.Reader2TZ);
                command.Parameters.AddWithValue("@R3TZ", oAfterAZ.Reader3TZ);
                command.Parameters.AddWithValue("@R4TZ", oAfterAZ.Reader4TZ);
                command.Parameters.AddWithValue("@R5TZ", oAfterAZ.Reader5TZ);
                command.Parameters.AddWithValue("@R6TZ", oAfterAZ.Reader6TZ);
                command.Parameters.AddWithValue("@R7TZ", oAfterAZ.Reader7TZ);
                command.Parameters.AddWithValue("@R8TZ", oAfterAZ.Reader8TZ);
                command.Parameters.AddWithValue("@R9TZ", oAfterAZ.Reader9TZ);
                command.Parameters.AddWithValue("@R10TZ", oAfterAZ.Reader10TZ);
                command.Parameters.AddWithValue("@R11TZ", oAfterAZ.Reader11TZ);
                command.Parameters.AddWithValue("@R12TZ", oAfterAZ.Reader12TZ);
                command.Parameters.AddWithValue("@R13TZ", oAfterAZ.Reader13TZ);
                command.Parameters.AddWithValue("@R14TZ", oAfterAZ.Reader14TZ);
                command.Parameters.AddWithValue("@R15TZ", oAfterAZ.Reader15TZ);
                command.Parameters.AddWithValue("@R16TZ", oAfterAZ.Reader16TZ);
                command.Parameters.AddWithValue("@Tag", oAfterAZ.Tag);
                command.Parameters.AddWithValue("@Alert", oAfterAZ.Alert);

                command.ExecuteNonQuery();
                command.Parameters.Clear();
                UtilityFunctions.LogInfo("Access Zone successfully updated.");
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in ChangeControllerStdAccessZones: {0}", ex.Message);
                UtilityFunctions.LogError("ChangeControllerStdAccessZones Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ChangeControllerStdAccessZones Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in ChangeControllerStdAccessZones: " + ex.Message);
            }
        }

        /// <summary>
        /// Begins a transaction, adds one STD_ACCESS_ZONE transaction set for the controller and
        /// zone, and records the id in _Transactions; the transaction is ended later by the batch
        /// in SaveAccessZones or Delete.
        /// </summary>
        private void DownloadAccessZone(int iContollerId, int iAccessZoneId)
        {
            int iTransaction = _DoorFunctions.VelocityClient.BeginTransaction();
            _DoorFunctions.InsertTransactionSet(iTransaction, iContollerId, "STD_ACCESS_ZONE", iAccessZoneId);
            _Transactions.Add(iTransaction);
        }

        //Return false if door group credentials or function groups are locked
        private bool ObtainLocks(SqlCommand command)
        {
            // All-or-nothing: both the credential and function group lock queries run first, and
            // if either returns a row every holder is logged and false is returned without locking
            // anything. Otherwise both sets are locked under Environment.UserName and
            // Environment.MachineName, which ReleaseLocks passes again to unlock.
            try
            {
                // Determine if credentials locked
                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "SL_DG_AreDoorGroupCredentialsLocked";
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                List<CredentialLock> lstCredInfo = new List<CredentialLock>();
                SqlDataReader reader = command.ExecuteReader();
                while (reader.Read())
                {
                    CredentialLock cred = new CredentialLock();
                    cred.CredentialID = int.Parse(reader["CredentialID"].ToString());
                    cred.LockName = reader["OperatorName"].ToString();
                    cred.LockWorkstation = reader["WorkstationName"].ToString();
                    lstCredInfo.Add(cred);
                }
                reader.Close();
                command.Parameters.Clear();

                // Determine if FGs locked
                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "SL_DG_AreDoorGroupFGsLocked";
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                List<FunctionGroupLock> lstFGInfo = new List<FunctionGroupLock>();
                reader = command.ExecuteReader();
                while (reader.Read())
                {
                    FunctionGroupLock fg = new FunctionGroupLock();
                    fg.FunctionGroupID = int.Parse(reader["FunctiongroupID"].ToString());
                    fg.LockName = reader["OperatorName"].ToString();
                    fg.LockWorkstation = reader["WorkstationName"].ToString();
                    lstFGInfo.Add(fg);
                }
                reader.Close();
                command.Parameters.Clear();

                if (lstFGInfo.Count > 0 || lstCredInfo.Count > 0)
                {
                    UtilityFunctions.LogWarn("Unable to obtain locks for relevant user credentials and/or function groups.");
                    for (int idx = 0; idx < lstCredInfo.Count; idx++)
                    {
                        UtilityFunctions.LogWarn("Credential ID [{0}] locked by operator '{1}' on workstation '{2}'.", lstCredInfo[idx].CredentialID, lstCredInfo[idx].LockName, lstCredInfo[idx].LockWorkstation);
                    }

                    for (int idx = 0; idx < lstFGInfo.Count; idx++)
                    {
                        UtilityFunctions.LogWarn("Function Group ID [{0}] locked by operator '{1}' on workstation '{2}'.", lstFGInfo[idx].FunctionGroupID, lstFGInfo[idx].LockName, lstFGInfo[idx].LockWorkstation);
                    }
                    return false;
                }

                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "SL_DG_LockDoorGroupCredentials";
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                command.Parameters.AddWithValue("@OperatorName", System.Environment.UserName);
                command.Parameters.AddWithValue("@ComputerName", System.Environment.MachineName);
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "SL_DG_LockDoorGroupFGs";
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                command.Parameters.AddWithValue("@OperatorName", System.Environment.UserName);
                command.Parameters.AddWithValue("@ComputerName", System.Environment.MachineName);
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                UtilityFunctions.LogInfo("Locks successfully obtained for relevant credentials and/or function groups.");
                return true;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in ObtainLocks: {0}", ex.Message);
                UtilityFunctions.LogError("ObtainLocks Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ObtainLocks Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in ObtainLocks: " + ex.Message);
            }
        }

        /// <summary>
        /// Unlocks the group's credentials and function groups under the same user and machine
        /// names ObtainLocks used. It is called after a successful save even when no locks were
        /// taken, and from the finally blocks while a lock flag is still set.
        /// </summary>
        private void ReleaseLocks(SqlCommand command)
        {
            try
            {
                command.CommandText = "SL_DG_UnLockDoorGroupCredentials";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                command.Parameters.AddWithValue("@OperatorName", System.Environment.UserName);
                command.Parameters.AddWithValue("@ComputerName", System.Environment.MachineName);
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                command.CommandText = "SL_DG_UnLockDoorGroupFGs";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                command.Parameters.AddWithValue("@OperatorName", System.Environment.UserName);
                command.Parameters.AddWithValue("@ComputerName", System.Environment.MachineName);
                command.ExecuteNonQuery();
                command.Parameters.Clear();

                UtilityFunctions.LogInfo("Locks released for Door Group credentials and function groups.");
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in ReleaseLocks: {0}", ex.Message);
                UtilityFunctions.LogError("ReleaseLocks Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ReleaseLocks Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in ReleaseLocks: " + ex.Message);
            }
        }

        /// <summary>
        /// Takes the door group component lock for Delete. Returns false when the row no longer
        /// exists or another holder already has the lock, otherwise whatever LockComponent returns.
        /// </summary>
        private bool LockDoorGroup(SqlCommand command)
        {
            try
            {

                // Check if door group exists
                command.CommandText = "Select DoorGroupId from DoorGroups where DoorGroupId = " + _DoorGroupID.ToString();
                command.CommandType = CommandType.Text;

                if (command.ExecuteScalar() == null)
                {
                    UtilityFunctions.LogError("Unable to lock Door Group ID [{0}]. The door group does not exist.", _DoorGroupID);
                    return false;
                }

                //Check if door group is locked
                if (_DoorFunctions.ComponentIsLocked(DoorGroupComponentType, _DoorGroupID, ""))
                {
                    UtilityFunctions.LogWarn("Unable to lock Door Group ID [{0}]. The door group is already locked and is in use.", _DoorGroupID);
                    return false;
                }

                return _DoorFunctions.LockComponent(DoorGroupComponentType, _DoorGroupID, "");

            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in LockDoorGroup: {0}", ex.Message);
                UtilityFunctions.LogError("LockDoorGroup Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("LockDoorGroup Exception Source: {0}", ex.Source);
                throw new Exception("Exception has occurred in LockDoorGroup: " + ex.Message);
            }
        }

        /// <summary>
        /// Chooses between rezoning and adding for one after zone. If any before zone sits on the
        /// same controller, the group's credentials and function groups there are moved to the new
        /// zone index; otherwise they are added to the controller, together with credentials
        /// reached through function groups. Example: before zones on controller 2; an after zone on
        /// 2 gives UPDATE, one on 9 gives ADD.
        /// </summary>
        private void UpdateUserCredentialAndFunctionGroup(SqlCommand command, AccessZone oAfterAZ)
        {
            // -1 when both lists are empty makes the loop run zero times and iMatch (0) fail the
            // iMatch < iBeforeCount test, which leads to ADD.
            int iBeforeCount = -1;

            if (_BeforeAccessZones.Count != 0 || _AfterAccessZones.Count != 0)
                iBeforeCount = _BeforeAccessZones.Count;

            int iMatch = 0;

            for (int i = 0; i < iBeforeCount; i++)
            {
                if (_BeforeAccessZones[i].ControllerID == oAfterAZ.ControllerID)
                {
                    break;
                }
                iMatch++;
            }

            if (iMatch < iBeforeCount)
            {
                UpdateUserCredentialsInDG(command, ModifyMethod.UPDATE, oAfterAZ.ControllerID, oAfterAZ.AccessZoneIndex);
                UpdateFunctionGroups(command, ModifyMethod.UPDATE, oAfterAZ.ControllerID, oAfterAZ.AccessZoneIndex);
                return;
            }
            else
            {
                UpdateUserCredentialsInDG(command, ModifyMethod.ADD, oAfterAZ.ControllerID, oAfterAZ.AccessZoneIndex);
                UpdateFunctionGroups(command, ModifyMethod.ADD, oAfterAZ.ControllerID, oAfterAZ.AccessZoneIndex);
                UpdateUserCredentialsInFG(command, ModifyMethod.ADD, oAfterAZ.ControllerID);
            }

            return;
        }

        /// <summary>
        /// Called for a before zone that no after zone took over. bFound starts true and turns
        /// false when an after zone is on the same controller, so it means no after zone is there;
        /// only then are credentials, function groups and function-group credentials deleted from
        /// that controller.
        /// </summary>
        private void DeleteUserCredentialAndFunctionGroup(SqlCommand command, AccessZone oBeforeAZ)
        {

            bool bFound = true;
            for (int i = 0; i < _AfterAccessZones.Count; i++)
            {
                if (_AfterAccessZones[i].ControllerID == oBeforeAZ.ControllerID)
                {
                    bFound = false;
                    break;
                }
            }

            if (bFound)
            {
                UpdateUserCredentialsInDG(command, ModifyMethod.DELETE, oBeforeAZ.ControllerID, oBeforeAZ.AccessZoneIndex);
                UpdateFunctionGroups(command, ModifyMethod.DELETE, oBeforeAZ.ControllerID, oBeforeAZ.AccessZoneIndex);
                UpdateUserCredentialsInFG(command, ModifyMethod.DELETE, oBeforeAZ.ControllerID);
            }

            return;
        }

        /// <summary>
        /// Applies one change to the controller copies of the group's credentials: a database batch
        /// procedure for ADD, UPDATE or DELETE, then transaction sets for the controller under a
        /// new transaction id. Returns early, with no transaction begun, when the group has no
        /// credentials. The id joins _Transactions only after all inserts succeed.
        /// </summary>
        private void UpdateUserCredentialsInDG(SqlCommand command, ModifyMethod eType, int iControllerId, int iAccessZoneIndex)
        {
            try
            {
                command.CommandText = "sp_FetchDoorGroupUserCredentials";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                SqlDataReader reader = command.ExecuteReader();

                command.Parameters.Clear();

                if (!reader.HasRows)
                {
                    reader.Close();
                    return;
                }
                else
                {
                    reader.Close();
                }

                // Port, X and DT addresses of the controller are copied into each transaction set
                // row; the first row wins, and they stay empty strings when the controller is not
                // found.
                command.CommandText = "sp_FetchControllerInfo";
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@ControllerID", iControllerId);

                string sPortAddr = "";
                string sXAddr = "";
                string sDTAddr = "";
                reader = command.ExecuteReader();
                command.Parameters.Clear();

                while (reader.Read())
                {
                    sPortAddr = reader["PortAddr"].ToString();
                    sXAddr = reader["XAddr"].ToString();
                    sDTAddr = reader["DTAddr"].ToString();
                    break;
                }

                reader.Close();

                int iTransaction = _DoorFunctions.VelocityClient.BeginTransaction();
                string sCommand = "";

                // ADD and UPDATE pass the zone index to the batch procedure; DELETE needs only the
                // controller. sCommand names the controller command for the transaction sets.
                switch (eType)
                {
                    case ModifyMethod.ADD:
                        command.CommandText = "SL_DG_BatchCreatePanelCredentialZone";
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                        command.Parameters.AddWithValue("@ControllerId", iControllerId);
                        command.Parameters.AddWithValue("@Zone", iAccessZoneIndex);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();

                        sCommand = "ADD_CREDENTIAL";
                        break;
                    case ModifyMethod.UPDATE:
                        command.CommandText = "SL_DG_BatchUpdatePanelCredentialZone";
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                        command.Parameters.AddWithValue("@ControllerId", iControllerId);
                        command.Parameters.AddWithValue("@Zone", iAccessZoneIndex);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();

                        sCommand = "REZONE_CREDENTIAL";
                        break;
                    case ModifyMethod.DELETE:
                        command.CommandText = "SL_DG_BatchDeletePanelCredential";
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                        command.Parameters.AddWithValue("@ControllerID", iControllerId);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();

                        sCommand = "DELETE_CREDENTIAL";
                        break;
                }

                StringBuilder sb = new StringBuilder();

                // With MultiAcess.multiAccessSupport the transaction sets are written by a stored
                // procedure that receives the ModifyMethod value rather than sCommand; otherwise
                // the INSERT ... SELECT below writes them.
                if (MultiAcess.multiAccessSupport)
                {
                    command.CommandText = "SL_DG_InsertTransactionSets_UpdateDGCredentials";
                    command.CommandType = CommandType.StoredProcedure;

                    command.Parameters.Clear();
                    command.Parameters.AddWithValue("@TranID", iTransaction);
                    command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                    command.Parameters.AddWithValue("@ControllerID", iControllerId);
                    command.Parameters.AddWithValue("@UpdateMethod", eType);
                    command.Parameters.AddWithValue("@WorkstationName", System.Environment.MachineName);
                    command.Parameters.AddWithValue("@OperatorID", _DoorFunctions.VelocityClient.OperatorID);
                    command.Parameters.AddWithValue("@ServerName", _DoorFunctions.VelocityClient.ServerName);
                    command.Parameters.AddWithValue("@PortAddr", sPortAddr);
                    command.Parameters.AddWithValue("@XAddr", sXAddr);
                    command.Parameters.AddWithValue("@DTAddr", sDTAddr);
                    command.ExecuteNonQuery();
                    command.Parameters.Clear();
                }
                else
                {
                    //Download credentials related to the door group only and not all credentials
                    sb.Append(@"INSERT INTO TransactionSets (TranID, ControllerID, DeviceType, DeviceID,");
                    // One row per distinct credential whose HostZone is this group, that is not a
                    // template, is host-activated and has a function other than 32, all under one
                    // transaction id with sCommand as the device type.
                    sb.AppendLine(@"WorkstationName, OperatorID, ServerName, PortAddr, XAddr, DTAddr)");
                    sb.AppendLine(@"(SELECT DISTINCT @TranID, @ControllerID, @DeviceType,");
                    sb.AppendLine(@"UserCredentials.CredentialID, @WorkstationName, @OperatorID,");
                    sb.AppendLine(@"@ServerName, @PortAddr, @XAddr, @DTAddr");
                    sb.AppendLine(@"FROM UserCredentials with (nolock) INNER JOIN UserCredentialFunctions with (nolock) ON UserCredentials.CredentialID = UserCredentialFunctions.CredentialID");
                    sb.Append(@"WHERE [Function] <> 32 AND HostZone = @DGID AND IsTemplate = 0 AND HostIsActivated = 1)");

                    command.CommandText = sb.ToString();
                    command.CommandType = CommandType.Text;
                    command.Parameters.AddWithValue("@TranID", iTransaction);
                    command.Parameters.AddWithValue("@ControllerID", iControllerId);
                    command.Parameters.AddWithValue("@DeviceType", sCommand);
                    command.Parameters.AddWithValue("@WorkstationName", System.Environment.MachineName);
                    command.Parameters.AddWithValue("@OperatorID", _DoorFunctions.VelocityClient.OperatorID);
                    command.Parameters.AddWithValue("@ServerName", _DoorFunctions.VelocityClient.ServerName);
                    command.Parameters.AddWithValue("@PortAddr", sPortAddr);
                    command.Parameters.AddWithValue("@XAddr", sXAddr);
                    command.Parameters.AddWithValue("@DTAddr", sDTAddr);
                    command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                    command.ExecuteNonQuery();
                    command.Parameters.Clear();
                }

                UtilityFunctions.LogInfo("Inserted transaction ({0}) for Controller ID [{1}]", sCommand, iControllerId);
                _Transactions.Add(iTransaction);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in UpdateUserCredentialsInDG: {0}", ex.Message);
                UtilityFunctions.LogError("UpdateUserCredentialsInDG Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("UpdateUserCredentialsInDG Exception Source: {0}", ex.Source);

                throw new Exception("Exception has occurred in UpdateUserCredentialsInDG: " + ex.Message);
            }
        }

        /// <summary>
        /// Applies one change to the controller copies of the function group extension functions
        /// tied to the group, queuing UPDATE_FGEXTENSION or DELETE_FGEXTENSION transaction sets
        /// under one transaction id. Returns early, with no transaction begun, when there are no
        /// such rows.
        /// </summary>
        private void UpdateFunctionGroups(SqlCommand command, ModifyMethod eType, int iControllerId, int iAccessZoneIndex)
        {
            int iFGIndex = 0;
            int iFGParam = 0;
            object objFGIndex = null;

            try
            {
                command.CommandType = CommandType.StoredProcedure;
                command.CommandText = "sp_FetchFunctionGroupExtbyDoorGroup";
                command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                SqlDataReader reader = command.ExecuteReader();

                command.Parameters.Clear();
                if (!reader.HasRows)
                {
                    reader.Close();
                    return;
                }
                //Add, update, or delete functions groups

                StringBuilder sb = new StringBuilder();
                int iTransaction = _DoorFunctions.VelocityClient.BeginTransaction();

                List<FunctionGroup> lstFG = new List<FunctionGroup>();

                // Rows are read into a list and the reader closed before the per-row commands run.
                while (reader.Read())
                {
                    FunctionGroup oFunc = new FunctionGroup();
                    oFunc.FunctionGroupID = int.Parse(reader["FunctionGroupID"].ToString());
                    oFunc.FunctionGroupExtensionID = int.Parse(reader["FunctiongroupExtensionID"].ToString());
                    oFunc.FunctionGroupExtensionFunctionID = int.Parse(reader["FunctiongroupExtensionFunctionID"].ToString());
                    lstFG.Add(oFunc);
                }

                reader.Close();

                // Several rows can share a FunctionGroupID; on ADD the first one creates the
                // controller index mapping and the later ones find it on lookup.
                foreach (FunctionGroup oFG in lstFG)
                {
                    switch (eType)
                    {
                        case ModifyMethod.ADD:
                            iFGIndex = 0;

                            //First Time For Given Controller, Determine Function Group Index...
                            sb.AppendLine(@"Select FunctionGroupIndex from FunctionGroupIDToFGIndex");
                            // ADD first looks for the function group's index on this controller; a
                            // null result means none is mapped yet.
                            sb.AppendFormat(@"Where FunctionGroupID = {0} AND ControllerID = {1}", oFG.FunctionGroupID, iControllerId);
                            command.CommandType = CommandType.Text;
                            command.CommandText = sb.ToString();
                            sb.Length = 0;
                            objFGIndex = command.ExecuteScalar();

                            if (objFGIndex == null)
                            {
                                //Determine FunctionGroupIndex to use
                                command.CommandType = CommandType.StoredProcedure;
                                command.CommandText = "kek_GetNextAvailableFunctionGroupIndex";
                                command.Parameters.AddWithValue("@ControllerId", iControllerId);

                                objFGIndex = command.ExecuteScalar();

                                command.Parameters.Clear();

                                iFGIndex = int.Parse(objFGIndex.ToString());

                                // An index of 0 means none is free; the method then returns at
                                // once, leaving the remaining rows of lstFG unprocessed.
                                if (iFGIndex == 0)
                                {
                                    UtilityFunctions.LogInfo("No Function Group Index is available for Controller ID [{0}].", iControllerId);
                                    return;
                                }

                                // The newly assigned index is recorded so later rows and later
                                // calls reuse it.
                                command.CommandType = CommandType.Text;
                                command.CommandText = "INSERT INTO FunctionGroupIDToFGIndex (FunctionGroupID, ControllerID, FunctionGroupIndex) Values ( " +
                                oFG.FunctionGroupID.ToString() + ", " + iControllerId.ToString() + ", " + iFGIndex.ToString() + ")";
                                command.ExecuteNonQuery();
                            }
                            else
                            {
                                iFGIndex = int.Parse(objFGIndex.ToString());
                            }

                            // The extension function is placed on the controller at that function
                            // group index and zone, and an UPDATE_FGEXTENSION set is queued for
                            // its extension.
                            command.CommandType = CommandType.StoredProcedure;
                            command.CommandText = "sp_CreatePanelFunctionGroupExtensionZone";
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", oFG.FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@FunctionGroupIndex", iFGIndex);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.Parameters.AddWithValue("@Zone", iAccessZoneIndex);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();

                            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "UPDATE_FGEXTENSION", oFG.FunctionGroupExtensionID);
                            break;
                        // UPDATE only moves the extension function to the new zone; the function
                        // group index is not looked at.
                        case ModifyMethod.UPDATE:
                            command.CommandType = CommandType.StoredProcedure;
                            command.CommandText = "sp_UpdatePanelFunctionGroupExtensionZone";
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", oFG.FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.Parameters.AddWithValue("@Zone", iAccessZoneIndex);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();

                            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "UPDATE_FGEXTENSION", oFG.FunctionGroupExtensionID);
                            break;
                        case ModifyMethod.DELETE:
                            // DELETE looks up the existing index, removes the extension function
                            // from the controller, then packs index and extension id into one
                            // value for the DELETE_FGEXTENSION set. The byte cast keeps only the
                            // low 8 bits, so the packing relies on indexes from 0 to 255.
                            iFGIndex = 0;

                            sb.AppendLine(@"Select FunctionGroupIndex from FunctionGroupIDToFGIndex");
                            sb.AppendFormat(@"Where FunctionGroupID = {0} AND ControllerID = {1}", oFG.FunctionGroupID, iControllerId);
                            command.CommandType = CommandType.Text;
                            command.CommandText = sb.ToString();
                            sb.Length = 0;
                            objFGIndex = command.ExecuteScalar();
                            iFGIndex = int.Parse(objFGIndex.ToString());

                            command.CommandType = CommandType.StoredProcedure;
                            command.CommandText = "sp_DeletePanelFunctionGroupExtension";
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", oFG.FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();

                            iFGParam = _DoorFunctions.PackDeletedFGExtensionParam((byte)iFGIndex, oFG.FunctionGroupExtensionID);
                            _DoorFunctions.InsertTransactionSet(iTransaction, iControllerId, "DELETE_FGEXTENSION", iFGParam);
                            break;
                    }
                }
                _Transactions.Add(iTransaction);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in UpdateFunctionGroups: {0}", ex.Message);
                UtilityFunctions.LogError("UpdateFunctionGroups Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("UpdateFunctionGroups Exception Source: {0}", ex.Source);

                throw new Exception("Exception has occurred in UpdateFunctionGroups: " + ex.Message);
            }
        }

        /// <summary>
        /// Adds or deletes on one controller the credentials that reach the group through function
        /// groups. A batch procedure updates the database first, then one transaction collects
        /// ADD_CREDENTIAL or DELETE_CREDENTIAL sets for those credentials that are host-activated
        /// and not templates. UPDATE selects no query, so for it the method returns without doing
        /// anything.
        /// </summary>
        private void UpdateUserCredentialsInFG(SqlCommand command, ModifyMethod eType, int iControllerId)
        {
            try
            {
                SqlDataReader reader = null;

                switch (eType)
                {
                    case ModifyMethod.ADD:
                        command.CommandType = CommandType.StoredProcedure;
                        command.CommandText = "SL_DG_FetchUserCredentialsByDoorGroupThroughFGtoAdd";
                        command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                        command.Parameters.AddWithValue("@CtrlID", iControllerId);
                        reader = command.ExecuteReader();
                        command.Parameters.Clear();
                        break;
                    case ModifyMethod.DELETE:
                        command.CommandType = CommandType.StoredProcedure;
                        command.CommandText = "SL_DG_FetchUserCredentialsByDoorGroupThroughFGtoDelete";
                        command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                        command.Parameters.AddWithValue("@CtrlID", iControllerId);
                        reader = command.ExecuteReader();
                        command.Parameters.Clear();
                        break;
                }

                // reader stays null for ModifyMethod.UPDATE.
                if (reader == null) return;

                if (!reader.HasRows)
                {
                    reader.Close();
                    return;
                }
                else
                {
                    // Credentials are read into a list first; the batch procedure and the
                    // transaction inserts then reuse the command.
                    List<ModifyCredential> lstCred = new List<ModifyCredential>();
                    int iCredID;
                    while (reader.Read())
                    {
                        ModifyCredential oMC = new ModifyCredential();
                        oMC.CredentialID = int.Parse(reader["CredentialID"].ToString());
                        oMC.IsHostActivated = bool.Parse(reader["HostIsActivated"].ToString());
                        oMC.IsTemplate = bool.Parse(reader["IsTemplate"].ToString());
                        lstCred.Add(oMC);
                    }
                    reader.Close();

                    //Do Not Tamper With Previous Records
                    switch (eType)
                    {
                        case ModifyMethod.ADD:
                            command.CommandType = CommandType.StoredProcedure;
                            command.CommandText = "SL_DG_BatchCreatePanelCredentialZone_FG";
                            command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();
                            break;
                        case ModifyMethod.DELETE:
                            command.CommandType = CommandType.StoredProcedure;
                            command.CommandText = "SL_DG_BatchDeletePanelCredential_FG";
                            command.Parameters.AddWithValue("@DGID", _DoorGroupID);
                            command.Parameters.AddWithValue("@ControllerID", iControllerId);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();
                            break;
                    }

                    // The transaction is begun after the batch procedure, and its id joins
                    // _Transactions even when every credential was filtered out below.
                    iCredID = _DoorFunctions.VelocityClient.BeginTransaction();

                    foreach (ModifyCredential oMC in lstCred)
                    {
                        switch (eType)
                        {
                            case ModifyMethod.ADD:
                                // Templates and credentials not activated on the host are changed
                                // in the database by the batch above but get no controller
                                // command.
                                if (!oMC.IsTemplate && oMC.IsHostActivated)
                                {
                                    _DoorFunctions.InsertTransactionSet(iCredID, iControllerId, "ADD_CREDENTIAL", oMC.CredentialID);
                                    UtilityFunctions.LogInfo("Added command: ADD_CREDENTIAL, Credential ID [{0}] to Controller ID [{1}]", oMC.CredentialID, iControllerId);
                                }
                                break;
                            case ModifyMethod.DELETE:
                                if (!oMC.IsTemplate && oMC.IsHostActivated)
                                {
                                    _DoorFunctions.InsertTransactionSet(iCredID, iControllerId, "DELETE_CREDENTIAL", oMC.CredentialID);
                                    UtilityFunctions.LogInfo("Added command: DELETE_CREDENTIAL, Credential ID [{0}] to Controller ID [{1}]", oMC.CredentialID, iControllerId);
                                }
                                break;
                        }
                    }
                    _Transactions.Add(iCredID);
                }
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("Exception has occurred in UpdateUserCredentialsInFG: {0}", ex.Message);
                UtilityFunctions.LogError("UpdateUserCredentialsInFG Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("UpdateUserCredentialsInFG Exception Source: {0}", ex.Source);

                throw new Exception("Exception has occurred in UpdateUserCredentialsInFG: " + ex.Message);
            }
        }

        /// <summary>
        /// Reads the doors DoorGroupDoors yields for the group id, numbers them from 0 in read
        /// order, and appends the same objects to both _OriginalDoors and _Doors. It appends rather
        /// than replaces, so CleanUp clears both lists before calling it.
        /// </summary>
        private void InitializeDGDoorCollection()
        {
            DoorGroupDoors oDGDoors = new DoorGroupDoors(_DoorFunctions, _DoorGroupID);
            int idx = 0;
            while (oDGDoors.MoveNext())
            {
                DoorGroupDoor oDGDoor = oDGDoors.Current as DoorGroupDoor;

                oDGDoor.Index = idx;

                _OriginalDoors.Add(oDGDoor);
                _Doors.Add(oDGDoor);
                idx++;
            }

            _CollectionInit = true;
        }

        private void UpdateIndices(int iIndex)
        {
            // Every entry after the removed position moves down by one; the removed entry itself
            // keeps its Index.
            for (int idx = iIndex + 1; idx < _Doors.Count; idx++)
            {
                _Doors[idx].Index = _Doors[idx].Index - 1;
            }
        }

        /// <summary>
        /// Checks one door before it enters or replaces a slot of _Doors, on its own connection
        /// from GetConnection since it runs outside any save. Throws 13000 or 13001 for a missing
        /// reader or time zone, 13002 when the door's controller has no unused access zone, and
        /// 13009 for a duplicate reader.
        /// </summary>
        private void ValidateDoorGroupDoor(DoorGroupDoor oDoorGroupDoor, bool bAddDoorGroupDoor)
        {
            if (oDoorGroupDoor.Reader == null) throw new DoorGroupValidationException("Door Group Door must have a reader assigned.", 13000);

            if (oDoorGroupDoor.TimeZone == null) throw new DoorGroupValidationException("Door Group Door must have a time zone assigned.", 13001);

            ISQLConnect sqlCon = null;

            try
            {
                sqlCon = _DoorFunctions.GetConnection();
                SqlCommand command = sqlCon.Connection.CreateCommand();

                //Check to see if there are even available Access Zones
                command.CommandType = CommandType.StoredProcedure;
                // The availability check is made for every door, whether or not the group already
                // has a zone on that controller.
                command.CommandText = "sp_dgFetchFirstNotUsedAccessZonebyController";
                command.Parameters.AddWithValue("@ControllerID", oDoorGroupDoor.Reader.ControllerID);
                SqlDataReader reader = command.ExecuteReader();

                bool bHasRows = reader.HasRows;

                reader.Close();

                if (!bHasRows)
                {
                    throw new DoorGroupValidationException("Door Group Door cannot be added. There are no more Access Zones available for this controller(s).", 13002);
                }

                //Check for duplicate reader in original door groups
                for (int i = 0; i < _Doors.Count; i++)
                {
                    //For Adding
                    if (bAddDoorGroupDoor)
                    {
                        // Duplicates are found with the reader's own Equals.
                        if (oDoorGroupDoor.Reader.Equals(_Doors[i].Reader))
                        {
                            throw new DoorGroupValidationException("Door Group Door cannot be added, door group door already exists in door group.", 13009);
                        }
                    }
                    else //For Updating
                    {
                        // On update, the entry at the same Index may keep its reader.
                        if (oDoorGroupDoor.Reader.Equals(_Doors[i].Reader) && oDoorGroupDoor.Index != _Doors[i].Index)
                        {
                            throw new DoorGroupValidationException("Door Group Door cannot be updated, door group door already exists in door group.", 13009);
                        }
                    }
                }

                return;
            }
            catch (DoorGroupValidationException dValEx)
            {
                throw dValEx;
            }
            catch (Exception ex)
            {
                throw new Exception("Door Group Door validation failed: " + ex.Message);
            }
            finally
            {
                // The connection is returned on every path, including validation failures.
                _DoorFunctions.ReleaseConnection(sqlCon);
            }
        }

        /// <summary>
        /// Writes detail log entries for the differences between _OriginalDoors and _Doors, matched
        /// by reader id: a matched reader with another time zone is logged as changed, an original
        /// reader no longer present as deleted, and a current reader not among the originals as
        /// added. Example: originals on readers 10 and 11, current on 11 with a new time zone and
        /// on 12, gives 10 deleted, 11 changed, 12 added.
        /// </summary>
        private void LogDoorGroupDoorChanges()
        {
            int ifind = 0;
            // ifind counts passed entries, so it equals _Doors.Count only when no reader matched.
            for (int i = 0; i < _OriginalDoors.Count; i++)
            {
                ifind = 0;
                for (int j = 0; j < _Doors.Count; j++)
                {
                    //See if found reader still present in new listing
                    if (_OriginalDoors[i].Reader.ReaderID == _Doors[j].Reader.ReaderID)
                    {
                        //if found and timezone is different
                        if (_OriginalDoors[i].TimeZone.TimeZoneID != _Doors[j].TimeZone.TimeZoneID)
                        {
                            _DoorFunctions.DetailLogEvent(_OriginalDoors[i].Reader.DoorName + "(" + _OriginalDoors[i].Reader.Address + ") was changed from <" +
                                _OriginalDoors[i].TimeZone.Name + "> to <" + _Doors[j].TimeZone.Name + ">.", "Door Group", _DoorGroupID, _DoorGroupName, "");
                        }
                        break;
                    }
                    ifind++;
                }

                //if not found, delete door group door
                if (ifind >= _Doors.Count)
                {
                    _DoorFunctions.DetailLogEvent(_OriginalDoors[i].Reader.DoorName + "(" + _OriginalDoors[i].Reader.Address + ") was deleted.", "Door Group", _DoorGroupID, _DoorGroupName, "");
                }
            }

            // Second pass finds additions; time zone changes were already logged in the first
            // pass.
            for (int i = 0; i < _Doors.Count; i++)
            {
                ifind = 0;
                for (int j = 0; j < _OriginalDoors.Count; j++)
                {
                    //See if reader found in original door group door listing
                    if (_Doors[i].Reader.ReaderID == _OriginalDoors[j].Reader.ReaderID)
                    {
                        break;
                    }
                    ifind++;
                }

                //not found, new door group door added
                if (ifind >= _OriginalDoors.Count)
                {
                    _DoorFunctions.DetailLogEvent(_Doors[i].Reader.DoorName + "(" + _Doors[i].Reader.Address + ")<" + _Doors[i].TimeZone.Name + "> was added.", "Door Group", _DoorGroupID, _DoorGroupName, "");
                }
            }
        }
        #endregion
    }
}
