/*
 * Checks whether a door group's controller change still fits every master door group that contains
 * it, then rebuilds those master door groups' access zones and queues controller transactions.
 * CanUpdateMDGWhenDoorGroupChanged runs four private checks in a fixed order and stops at the
 * first one that returns false. UpdateMasterDoorGroupOnDoorGroupChange hands each master door
 * group to DoorGroupMDG between ObtainLocks and ReleaseLocks, then groups queued transaction sets
 * with OptimizeTransactions. Each database method takes its own connection from DoorUtil and
 * releases it in finally. Caught errors are logged and rethrown, except in LockMasterDoorGroup and
 * ObtainLocks, which return false instead.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using VelocityAdapter;
using VelocityDoorGroups.AccessZones;
using VelocityDoorGroups.AccessConflicts;
using VelocityDoorGroups.Utilities;

namespace VelocityDoorGroups.MasterDoors
{
    /// <summary>
    /// Holds only static methods and no fields, so no state carries over between calls; everything
    /// shared between steps travels through the database, the DoorUtil argument or DoorGroupMDG
    /// objects.
    /// </summary>
    internal class MasterDoorGroupSupport
    {
        /// <summary>
        /// Returns true at once when the door group belongs to no master door group. Otherwise it
        /// runs the zone, SAZ slot, controller conflict and function group index checks in that
        /// order and returns false at the first failure, so later checks never run. sControllers
        /// goes to the first three checks and sNewControllers only to the last. Each check opens
        /// its own connection, so this method's connection stays held while they run.
        /// </summary>
        public static bool CanUpdateMDGWhenDoorGroupChanged(DoorUtil dFunctions, int iDoorGroupId, string sControllers, string sNewControllers)
        {
            // Starts as null so the finally block has a value to pass even if GetConnection
            // throws.
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                // The door group ID is an int formatted straight into the SQL text. Only whether a
                // row exists matters; the ordering just decides which ID ExecuteScalar would hand
                // back.
                cmd.CommandText = string.Format("SELECT MasterDoorGroupID FROM MasterDoorGroupsToDoorGroups WHERE DoorGroupID = {0} order by MasterDoorGroupID", iDoorGroupId);
                cmd.CommandType = CommandType.Text;


                // ExecuteScalar returns null when the query yields no rows, which is the only case
                // treated as "not in any master door group".
                if (cmd.ExecuteScalar() == null)
                {
                    UtilityFunctions.LogInfo("No master door droups associated with door group, no need to check for master door group conflicts.");
                    return true;
                }

                // Each check writes its own log lines for the controllers that fail, so this
                // method returns false without logging anything more.
                if (!CheckZoneAvailabilityDueToDGChange(dFunctions, sControllers))
                {
                    return false;
                }

                if (!CheckSAZSlotAvailabilityDueToDGChange(dFunctions, iDoorGroupId, sControllers))
                {
                    return false;
                }

                if (!CheckConflictingControllersDueToDGChange(dFunctions, iDoorGroupId, sControllers))
                {
                    return false;
                }

                // This is the only check given the newly added controllers rather than the full
                // controller list, because it counts function group index slots per new
                // controller.
                if (!CheckFGIndexSlotAvailabilityDueToDGChange(dFunctions, iDoorGroupId, sNewControllers))
                {
                    return false;
                }

                return true;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.CanUpdateMDGWhenDoorGroupChanged: {0}", ex.Message);
                // SqlExceptions reach the caller as SqlException, while other exceptions are
                // logged in more detail before being rethrown.
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in CanUpdateMDGWhenDoorGroupChanged: {0}", ex.Message);
                UtilityFunctions.LogError("CanUpdateMDGWhenDoorGroupChanged Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CanUpdateMDGWhenDoorGroupChanged Exception Source: {0}", ex.Source);
                throw ex;
            }
            finally
            {
                // Runs on every path, including when GetConnection itself threw, in which case
                // ReleaseConnection receives null.
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        #region "Support"

        /// <summary>
        /// Supporting function to CanUpdateMDGWhenDoorGroupChanged.
        /// Checks for availability of Master Access Zones due to addition/removal of Controllers from Door Group.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="sControllerIds">List of Controller IDs in Door Group.</param>
        /// <returns>Returns false if Controllers run out of Zones, true if no Controller has run out of Zones.</returns>
        private static bool CheckZoneAvailabilityDueToDGChange(DoorUtil dFunctions, string sControllerIds)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                // The stored procedure is given only the controller list, not the door group, and
                // returns one row, with a controller_name column, for each controller it reports
                // as having no master access zone left.
                cmd.CommandText = "SL_MDG_FetchControllersRunOutOfMAZFromListOfControllers";
                cmd.Parameters.AddWithValue("@ControllerList", sControllerIds);
                SqlDataReader sdr = cmd.ExecuteReader();
                // HasRows has to be read before Close, because a closed SqlDataReader throws on
                // HasRows; the returned result is the inverse of this flag.
                bool bRowExists = sdr.HasRows;

                // The rows are read only to log each controller by name; their count does not
                // change the result.
                while (sdr.Read())
                {
                    UtilityFunctions.LogInfo("No Master Access Zones available for Controller '{0}'", sdr["controller_name"]);
                }

                sdr.Close();

                return !bRowExists;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.CheckZoneAvailabilityDueToDGChange: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in CheckZoneAvailabilityDueToDGChange: {0}", ex.Message);
                UtilityFunctions.LogError("CheckZoneAvailabilityDueToDGChange Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CheckZoneAvailabilityDueToDGChange Exception Source: {0}", ex.Source);
                // Non-SQL failures are replaced by a plain Exception whose message carries the
                // original message, so callers see the method name prefixed to it.
                throw new Exception("An Exception has occurred in CheckZoneAvailabilityDueToDGChange: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to CanUpdateMDGWhenDoorGroupChanged.
        /// Checks for availability of Access Zone slots due to addition/removal of Controllers from Door Group.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iDoorGroupId">DoorGroup ID.</param>
        /// <param name="sControllerIds">List of Controller IDs in Door Group.</param>
        /// <returns>Returns false if Controllers run out of SAZ slots, true if no Controller has run out of SAZ slots.</returns>
        private static bool CheckSAZSlotAvailabilityDueToDGChange(DoorUtil dFunctions, int iDoorGroupId, string sControllerIds)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd;

                // Get master door groups by door group
                cmd = dbVelocity.Connection.CreateCommand();
                // Collects every master door group that contains this door group; each one is
                // checked separately below.
                cmd.CommandText = "SL_MDG_FetchMasterDoorGroupsByDG";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@DGID", iDoorGroupId);
                SqlDataReader sdr = cmd.ExecuteReader();

                // Populate the master door group collection
                ArrayList alMasterDoorGroups = new ArrayList();
                while (sdr.Read())
                {
                    alMasterDoorGroups.Add(sdr["MasterDoorGroupID"]);
                }
                sdr.Close();
                // The same command object is reused for every query, so its parameters must be
                // cleared before the next stored procedure call, or @DGID would be sent along with
                // the next call's parameters.
                cmd.Parameters.Clear();

                // Lets the method stand on its own when called for a door group that belongs to no
                // master door group.
                if (alMasterDoorGroups.Count == 0)
                {
                    return true;
                }

                // The loop stops at the first master door group whose controllers would overflow,
                // so later master door groups are neither checked nor logged.
                for (int iCnt = 0; iCnt < alMasterDoorGroups.Count; iCnt++)
                {
                    // Get other affected door groups
                    cmd.CommandText = "SL_MDG_FetchDoorGroupsByMDG";
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@MDGID", alMasterDoorGroups[iCnt]);
                    // Built fresh for each master door group, so door group IDs from one master
                    // door group never reach the next one's check.
                    List<string> oDoorGroupsTakingSAZs = new List<string>();
                    sdr = cmd.ExecuteReader();
                    while (sdr.Read())
                    {
                        // The changed door group is left out because its controllers are passed
                        // separately as the proposed list. Example: master door group 7 holds door
                        // groups 3, 5 and 9; for iDoorGroupId 5 the list becomes 3 and 9, sent as
                        // "3,9". If 5 is the only member, an empty string is sent.
                        if (int.Parse(sdr["DoorGroupID"].ToString()) != iDoorGroupId)
                        {
                            oDoorGroupsTakingSAZs.Add(sdr["DoorGroupID"].ToString());
                        }
                    }
                    sdr.Close();
                    cmd.Parameters.Clear();

                    // Get Controllers that would have more than 8 SAZs
                    cmd.CommandText = "SL_MDG_FetchControllersHavingMoreThan8SAZsInOneControllerDueToDGChange";
                    cmd.CommandType = CommandType.StoredProcedure;
                    // Both lists travel as comma-separated strings; the stored procedure receives
                    // the other door groups and the proposed controllers, and returns the
                    // controllers it reports as over the SAZ limit.
                    cmd.Parameters.AddWithValue("@DGList", string.Join(",", oDoorGroupsTakingSAZs.ToArray()));
                    cmd.Parameters.AddWithValue("@ControllerList", sControllerIds);
                    sdr = cmd.ExecuteReader();
                    // Captured before Close for the same reason as in the zone check; any returned
                    // row means at least one controller has no SAZ slot left.
                    bool bRowExists = sdr.HasRows;
                    while (sdr.Read())
                    {
                        UtilityFunctions.LogWarn("No SAZ slot available for Controller '{0}'.", sdr["controller_name"]);
                    }
                    sdr.Close();
                    cmd.Parameters.Clear();

                    // Returns only after every failing controller of this master door group has
                    // been logged.
                    if (bRowExists)
                    {
                        return false;
                    }
                }

                return true;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.CheckSAZSlotAvailabilityDueToDGChange: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                // Unlike the other methods, these three messages are built by string concatenation
                // rather than passed as format arguments.
                UtilityFunctions.LogError("An Exception has occurred in CheckSAZSlotAvailabilityDueToDGChange: {0}" + ex.Message);
                UtilityFunctions.LogError("CheckSAZSlotAvailabilityDueToDGChange Exception Stack Trace: {0}" + ex.StackTrace);
                UtilityFunctions.LogError("CheckSAZSlotAvailabilityDueToDGChange Exception Source: {0}" + ex.Source);
                throw new Exception("An Exception has occurred in CheckSAZSlotAvailabilityDueToDGChange: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to CanUpdateMDGWhenDoorGroupChanged.
        /// Checks for conflicting Controllers due to addition/removal of Controllers from Door Group.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iDoorGroupId">DoorGroup ID.</param>
        /// <param name="sControllerIds">List of Controller IDs in Door Group.</param>
        /// <returns>Returns true if no conflicts in Controller due to DG change, false if there exists conflict.</returns>
        private static bool CheckConflictingControllersDueToDGChange(DoorUtil dFunctions, int iDoorGroupId, string sControllerIds)
        {
            // An empty controller list skips all database work and returns true. The test runs
            // before the try block, so a null list throws NullReferenceException without being
            // logged here.
            if (sControllerIds.Equals(""))
            {
                return true;
            }

            ISQLConnect dbVelocity = null;

            try
            {
                //Open connection
                dbVelocity = dFunctions.GetConnection();

                // Get MasterDoorGroup that contains particular DoorGroup
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = "SL_MDG_FetchMasterDoorGroupsByDG";
                cmd.Parameters.AddWithValue("@DGID", iDoorGroupId);
                SqlDataReader sdr = cmd.ExecuteReader();
                ArrayList alMasterDoorGroups = new ArrayList();
                while (sdr.Read())
                {
                    alMasterDoorGroups.Add(sdr["MasterDoorGroupID"]);
                }
                sdr.Close();
                // Parameters are cleared after every query because the single command object is
                // reused for all of the stored procedures below.
                cmd.Parameters.Clear();

                if (alMasterDoorGroups.Count == 0)
                {
                    return true;
                }

                // Both flags are overwritten on each pass of the loop, so they describe only the
                // master door group being checked.
                bool bCredentialLocksExist = false;
                bool bFGLocksExist = false;

                for (int iCnt = 0; iCnt < alMasterDoorGroups.Count; iCnt++)
                {
                    // Append the affected door group's controller to the list of updated controller's list.
                    string sAfterDGConstructionControllers = sControllerIds;
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "SL_MDG_FetchControllersTobeContainedInAMDGAfterDGChanged";
                    cmd.Parameters.AddWithValue("@MDGID", alMasterDoorGroups[iCnt]);
                    cmd.Parameters.AddWithValue("@DGID", iDoorGroupId);
                    cmd.Parameters.AddWithValue("@ControllerList", sControllerIds);
                    sdr = cmd.ExecuteReader();

                    while (sdr.Read())
                    {
                        sAfterDGConstructionControllers = sAfterDGConstructionControllers +
                                                          "," +
                                                          sdr["ControllerID"].ToString();
                    }

                    sdr.Close();
                    cmd.Parameters.Clear();

                    // Fetch possible conflicting results and credentials.
                    cmd.CommandType = CommandType.StoredProcedure;
                    // Returns one row for each credential, controller and function index that
                    // conflicts within this master door group once the combined controller list
                    // applies.
                    cmd.CommandText = "kek_FetchConflictingCredentialsControllersforMDGDueToDGChange";
                    cmd.Parameters.AddWithValue("@MasterDoorGroupId", alMasterDoorGroups[iCnt]);
                    cmd.Parameters.AddWithValue("@MDGControllerList", sAfterDGConstructionControllers);
                    sdr = cmd.ExecuteReader();
                    // Captured before the rows are read, but the method returns false only after
                    // every conflict has been named in the log below.
                    bCredentialLocksExist = sdr.HasRows;

                    List<CredentialConflict> oCredConflicts = new List<CredentialConflict>();
                    string sControllerName = "";
                    string sFunctionName = "";
                    string sFunctionCategory = "";

                    while (sdr.Read())
                    {
                        CredentialConflict oCredConflict = new CredentialConflict();
                        // Values are converted through ToString and int.Parse, so a null column
                        // becomes an empty string and raises FormatException, which the general
                        // catch wraps.
                        oCredConflict.ControllerID = int.Parse(sdr["ControllerID"].ToString());
                        oCredConflict.CredentialID = int.Parse(sdr["CredentialID"].ToString());
                        oCredConflict.FunctionIndex = int.Parse(sdr["Function"].ToString());
                        oCredConflicts.Add(oCredConflict);
                    }

                    sdr.Close();
                    cmd.Parameters.Clear();

                    // Each conflict costs two more round trips, one for the controller name and
                    // one for the function names, so N conflicts make 2N extra queries; names
                    // default to empty when a lookup finds nothing.
                    for (int iCount = 0; iCount < oCredConflicts.Count; iCount++)
                    {
                        sControllerName = "";
                        sFunctionName = "";
                        sFunctionCategory = "";

                        // Get ControllerName for conflict
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandText = "sp_FetchController";
                        cmd.Parameters.AddWithValue("@ControllerID", oCredConflicts[iCount].ControllerID);
                        sdr = cmd.ExecuteReader();

                        while (sdr.Read())
                        {
                            // Only the first row is used; the break stops the loop after one read.
                            sControllerName = sdr["Controller_name"].ToString();
                            break;
                        }

                        sdr.Close();
                        cmd.Parameters.Clear();

                        // Get FunctionName and FunctionCategory of FunctionIndex which causes conflict
                        cmd.CommandType = CommandType.Text;
                        // The function index is an int joined directly into the SQL text. If the
                        // view returns several rows, the last row read sets the names, because
                        // this loop has no break.
                        cmd.CommandText = "SELECT * FROM view_hostuserfunctions WHERE FunctionIndex = " + oCredConflicts[iCount].FunctionIndex.ToString();
                        sdr = cmd.ExecuteReader();

                        while (sdr.Read())
                        {
                            // A customized name wins unless it is empty or whitespace, checked
                            // after Trim; the category name follows the same rule.
                            if (sdr["CustomizedFunctionName"].ToString().Trim().Equals(""))
                            {
                                sFunctionName = sdr["FunctionName"].ToString();
                            }
                            else
                            {
                                sFunctionName = sdr["CustomizedFunctionName"].ToString();
                            }

                            if (sdr["CustomizedFunctionCategoryName"].ToString().Trim().Equals(""))
                            {
                                sFunctionCategory = sdr["FunctionCategoryName"].ToString();
                            }
                            else
                            {
                                sFunctionCategory = sdr["CustomizedFunctionCategoryName"].ToString();
                            }
                        }

                        sdr.Close();

                        UtilityFunctions.LogWarn(
                            "Credential ID [{0}] in Controller [ID={1}] '{2}' has conflicts for Function '{3}' (Function Category = '{4}').",
                            oCredConflicts[iCount].CredentialID,
                            oCredConflicts[iCount].ControllerID,
                            sControllerName,
                            sFunctionName,
                            sFunctionCategory);
                    }

                    // With credential conflicts present the method returns here, so function group
                    // conflicts for this master door group are not queried or logged.
                    if (bCredentialLocksExist)
                    {
                        return false;
                    }

                    cmd.CommandType = CommandType.StoredProcedure;
                    // These rows already carry the controller, function, category and function
                    // group names, so no further lookups are needed while logging them.
                    cmd.CommandText = "kek_FetchConflictingFunctionGroupControllersforMDGDueToDGChange";
                    cmd.Parameters.AddWithValue("@MasterDoorGroupId", alMasterDoorGroups[iCnt]);
                    cmd.Parameters.AddWithValue("@MDGControllerList", sAfterDGConstructionControllers);
                    sdr = cmd.ExecuteReader();
                    bFGLocksExist = sdr.HasRows;
                    while (sdr.Read())
                    {
                        sControllerName = sdr["Controller_name"].ToString();
                        sFunctionName = "";
                        sFunctionCategory = "";

                        if (sdr["CustomizedFunctionName"].ToString().Trim().Equals(""))
                        {
                            sFunctionName = sdr["FunctionName"].ToString();
                        }
                        else
                        {
                            sFunctionName = sdr["CustomizedFunctionName"].ToString();
                        }

                        if (sdr["CustomizedFunctionCategoryName"].ToString().Trim().Equals(""))
                        {
                            sFunctionCategory = sdr["FunctionCategoryName"].ToString();
                        }
                        else
                        {
                            sFunctionCategory = sdr["CustomizedFunctionCategoryName"].ToString();
                        }

                        UtilityFunctions.LogWarn("Conflict in Controller '{0}' with Function '{1}' (Function Category = '{2}') in Function Group '{3}' (Extension = {4}).",
                                                    sdr["Controller_name"],
                                                    sFunctionName,
                                                    sFunctionCategory,
                                                    sdr["FunctionGroupName"],
                                                    sdr["Extension"]
                            );
                    }

                    sdr.Close();
                    cmd.Parameters.Clear();

                    // Only reached when credentials were clear; conflicts in any master door group
                    // stop the whole check.
                    if (bFGLocksExist)
                    {
                        return false;
                    }
                }

                return true;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.CheckConflictingControllersDueToDGChange: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in CheckConflictingControllersDueToDGChange: {0}", ex.Message);
                UtilityFunctions.LogError("CheckConflictingControllersDueToDGChange Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CheckConflictingControllersDueToDGChange Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in CheckConflictingControllersDueToDGChange: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to CanUpdateMDGWhenDoorGroupChanged.
        /// Checks for availability of Function Group Index slots due to addition/removal of Controllers from Door Group.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iDoorGroupId">DoorGroup ID.</param>
        /// <param name="sNewControllerIds">List of new Controller IDs in Door Group.</param>
        /// <returns>Return false if controller(s) does not have sufficent FGIndexes, true if no problem with FGIndexes.</returns>
        private static bool CheckFGIndexSlotAvailabilityDueToDGChange(DoorUtil dFunctions, int iDoorGroupId, string sNewControllerIds)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();

                // Get master door groups by door group
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandText = "SL_MDG_FetchMasterDoorGroupsByDG";
                cmd.CommandType = CommandType.StoredProcedure;
                // Same lookup as in the SAZ check, but the IDs are kept as strings so they can be
                // joined into a comma list below.
                cmd.Parameters.AddWithValue("@DGID", iDoorGroupId);

                // Populate Master Door Group collection
                List<string> slMasterDoorGroups = new List<string>();
                SqlDataReader sdr = cmd.ExecuteReader();
                while (sdr.Read())
                {
                    slMasterDoorGroups.Add(sdr["MasterDoorGroupID"].ToString());
                }

                sdr.Close();
                cmd.Parameters.Clear();

                // No master door groups means no function groups to place, so the check passes.
                if (slMasterDoorGroups.Count == 0)
                {
                    return true;
                }

                // Get Function Groups of the various Master Door Groups
                cmd.CommandText = "SL_MDG_FetchMasterDoorGroupFunctionGroups";
                cmd.CommandType = CommandType.StoredProcedure;
                // The master door group IDs go in as one comma-separated string, for example
                // "7,12".
                cmd.Parameters.AddWithValue("@MDGIDList", string.Join(",", slMasterDoorGroups.ToArray()));
                List<string> slFGs = new List<string>();
                sdr = cmd.ExecuteReader();
                while (sdr.Read())
                {
                    slFGs.Add(sdr["FunctiongroupID"].ToString());
                }

                sdr.Close();
                cmd.Parameters.Clear();

                // With no function groups across those master door groups no index slots are
                // needed, so the check passes.
                if (slFGs.Count == 0)
                {
                    return true;
                }
                 
                // A blank list of new controllers skips the loop and returns true; controllers
                // already in the door group are not re-counted here.
                if (!sNewControllerIds.Trim().Equals(""))
                {
                    string[] arrFGIds = slFGs.ToArray();
                    // Items are used exactly as split, with no trimming, so "3,4" yields the
                    // values "3" and "4".
                    string[] arrNewControllerIds = sNewControllerIds.Split(',');

                    for (int iCnt = 0; iCnt < arrNewControllerIds.Length; iCnt++)
                    {
                        // Find out how many FGI slots are allocated
                        int iAllocatedSlots = 0;
                        int iRequiredSlots = 0;

                        // Cleared at the top of each pass so that @ControllerID holds one value;
                        // all three queries in a pass share that single parameter.
                        cmd.Parameters.Clear();
                        cmd.Parameters.AddWithValue("@ControllerID", arrNewControllerIds[iCnt]);

                        cmd.CommandType = CommandType.Text;
                        cmd.CommandText = "SELECT Count(*) FROM FunctionGroupIDtoFGIndex WHERE ControllerID = @ControllerID";
                        // Counts every function group index row held on this controller, whatever
                        // function group it belongs to.
                        iAllocatedSlots = int.Parse(cmd.ExecuteScalar().ToString());

                        // Find out how many of the MDG's FGs already hold slots on the controller
                        cmd.CommandType = CommandType.Text;
                        // Counts how many of the master door group's function groups already hold
                        // an index on this controller; the function group IDs are joined straight
                        // into the IN list.
                        cmd.CommandText = String.Format("SELECT Count(*) FROM FunctionGroupIDtoFGIndex WHERE ControllerID = @ControllerID AND FunctionGroupId in ({0})", string.Join(",", arrFGIds));
                        iRequiredSlots = int.Parse(cmd.ExecuteScalar().ToString());

                        // Free slots are 255 minus the allocated count; slots needed are the
                        // function group count plus 1 minus those already held. Example: 250
                        // allocated, 7 function groups, 2 already held gives 5 free against 6
                        // needed, so the check fails; with 248 allocated, 7 free against 6 needed
                        // passes.
                        if (255 - iAllocatedSlots < (arrFGIds.Length + 1 - iRequiredSlots))
                        {
                            cmd.CommandType = CommandType.Text;
                            cmd.CommandText = "SELECT Controller_Name FROM Controllers WHERE Controller_ID = @ControllerID";

                            // ExecuteScalar is null when no controller row exists, in which case
                            // the warning shows only the ID.
                            object oControllerName = cmd.ExecuteScalar();
                            if (oControllerName == null)
                            {
                                UtilityFunctions.LogWarn("No Function Group slot indices available for Controller [{0}].", arrNewControllerIds[iCnt]);
                            }
                            else
                            {
                                UtilityFunctions.LogWarn("No Function Group slot indices available for Controller [{0}] '{1}'", arrNewControllerIds[iCnt], oControllerName);
                            }

                            // The first controller short of slots ends the check; later new
                            // controllers are not examined.
                            return false;
                        }


                    }
                }

                return true;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.CheckFGIndexSlotAvailabilityDueToDGChange: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in CheckFGIndexSlotAvailabilityDueToDGChange: {0}", ex.Message);
                UtilityFunctions.LogError("CheckFGIndexSlotAvailabilityDueToDGChange Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CheckFGIndexSlotAvailabilityDueToDGChange Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in CheckFGIndexSlotAvailabilityDueToDGChange: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Updates the master door groups that contains the door group.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iDoorGroupId">DoorGroup ID.</param>
        /// <param name="sDoorGroupName">DoorGroup name.</param>
        /// <param name="bDelete">Flag to indicate whether the Door Group is to be deleted.</param>
        /// <returns>Return true regardless.</returns>
        public static bool UpdateMasterDoorGroupOnDoorGroupChange(DoorUtil dFunctions, int iDoorGroupId, string sDoorGroupName, bool bDelete)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                SqlCommand cmd;

                // Get the master door group that contains the particular door group
                StringBuilder sbSQL = new StringBuilder();
                // The inner join returns the ID and the name together so each DoorGroupMDG can
                // carry both into the lock messages and the detail log.
                sbSQL.AppendLine("SELECT MasterDoorGroups.MasterDoorGroupID, MasterDoorGroupName");
                sbSQL.AppendLine("FROM MasterDoorGroupsToDoorGroups inner join MasterDoorGroups");
                sbSQL.AppendLine("ON MasterDoorGroupsToDoorGroups.MasterDoorGroupID = MasterDoorGroups.MasterDoorGroupID");
                sbSQL.AppendFormat("WHERE DoorGroupID = {0} order by masterdoorgroups.MasterDoorGroupID", iDoorGroupId);

                // Get the particular Door Group and modify the SAZs.
                dbVelocity = dFunctions.GetConnection();
                cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = sbSQL.ToString();
                // Filled once from the query and then walked several times: to rebuild zones, to
                // end each one's transactions, and to log deletions.
                List<DoorGroupMDG> lMasterDoorGroups = new List<DoorGroupMDG>();

                SqlDataReader sdr = cmd.ExecuteReader();
                while (sdr.Read())
                {
                    // Each DoorGroupMDG gets the same DoorUtil and later the same command object,
                    // so its database calls run on this method's connection.
                    DoorGroupMDG dgMasterDoorGroup = new DoorGroupMDG(dFunctions);
                    dgMasterDoorGroup.MasterDoorGroupID = int.Parse(sdr["MasterDoorGroupID"].ToString());
                    dgMasterDoorGroup.MasterDoorGroupName = sdr["MasterDoorGroupName"].ToString();
                    lMasterDoorGroups.Add(dgMasterDoorGroup);
                }

                sdr.Close();

                // With no containing master door group nothing is rebuilt, no transaction batch is
                // ended, and the bDelete branch below does not run.
                if (lMasterDoorGroups.Count == 0)
                {
                    return true;
                }

                // Per master door group the order is: read the current zones, compute the new
                // zones, take locks, write the zones, release locks. Both builds run before
                // ObtainLocks, so they read data while the locks are not yet held.
                foreach (DoorGroupMDG dgMasterDoorGroup in lMasterDoorGroups)
                {
                    // Get SAZs/Controllers before 
                    dgMasterDoorGroup.BuildBeforeMasterAccessZone(cmd);

                    // Calculate what the new SAZs/Controllers should be
                    dgMasterDoorGroup.BuildAfterMasterAccessZone(cmd);

                    // Lock the credentials and function groups of the master door group.
                    if (!ObtainLocks(dFunctions, dgMasterDoorGroup.MasterDoorGroupID, dgMasterDoorGroup.MasterDoorGroupName))
                    {
                        // A lock failure throws out of the loop, so master door groups earlier in
                        // the list keep their written zones while the transaction batches below
                        // are not ended.
                        throw new Exception(string.Format("Unable to obtain credential and function group locks for Master Door Group [ID={0}] '{1}'.", dgMasterDoorGroup.MasterDoorGroupID, dgMasterDoorGroup.MasterDoorGroupName));
                    }

                    // The finally block makes ReleaseLocks run even when SetMasterAccessZoneData
                    // throws; if ReleaseLocks itself throws there, its exception replaces the
                    // original one.
                    try
                    {
                        // Build Access Zones.
                        dgMasterDoorGroup.SetMasterAccessZoneData(cmd);
                    }
                    finally
                    {
                        // Release the locks on the credentials and function groups.
                        ReleaseLocks(dFunctions, dgMasterDoorGroup.MasterDoorGroupID, dgMasterDoorGroup.MasterDoorGroupName);
                    }
                }

                // Optimize the transactions
                List<int> transactionIDs = OptimizeTransactions(dFunctions);
                dFunctions.EndTransactionBatch(transactionIDs);

                // End transaction of MDG creation and editing
                foreach (DoorGroupMDG dgMasterDoorGroup in lMasterDoorGroups)
                {
                    // Each DoorGroupMDG's own transaction IDs are ended only after the grouped
                    // batch has been ended.
                    dFunctions.EndTransactionBatch(dgMasterDoorGroup.Transactions);
                }

                // Link rows are removed only after zones are rebuilt and transactions ended; one
                // detail log entry is then written per master door group the door group left.
                if (bDelete)
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandText = "Delete FROM MasterDoorGroupsToDoorGroups where DoorGroupID = " + iDoorGroupId.ToString();
                    cmd.ExecuteNonQuery();

                    //DetailLog the deletion
                    foreach (DoorGroupMDG dg in lMasterDoorGroups)
                    {
                        dFunctions.DetailLogEvent(sDoorGroupName + " was deleted from " + dg.MasterDoorGroupName, "Master Door Group", dg.MasterDoorGroupID, dg.MasterDoorGroupName, sDoorGroupName + " was deleted.");
                    }
                }

                return true;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.UpdateMasterDoorGroupOnDoorGroupChange: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in UpdateMasterDoorGroupOnDoorGroupChange: {0}", ex.Message);
                UtilityFunctions.LogError("UpdateMasterDoorGroupOnDoorGroupChange Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("UpdateMasterDoorGroupOnDoorGroupChange Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in UpdateMasterDoorGroupOnDoorGroupChange: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Optimizes by combining transactions that share the same Controller ID and Device Type.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <returns>Returns list of Transactions.</returns>
        public static List<int> OptimizeTransactions(DoorUtil dFunctions)
        {
            ISQLConnect dbVelocity = null;
            SqlCommand cmd;
            ArrayList alControllers = new ArrayList();
            ArrayList alDeviceTypes = new ArrayList();
            List<string> lTransactionSetStatements = new List<string>();
            List<int> lTransactionIDs = new List<int>();

            try
            {
                // Populate all the transaction sets in the controller and device type panel
                dbVelocity = dFunctions.GetConnection();
                cmd = dbVelocity.Connection.CreateCommand();

                int iTransactionId = -1;

                StringBuilder sbSQL = new StringBuilder();
                // The ordering by ControllerID then DeviceType is required, because the grouping
                // below compares each row only with the last pair that started a transaction; with
                // (nolock) the rows are read without waiting for other writers' locks.
                sbSQL.AppendFormat("Select * from MDGTempTransactionSets with (nolock) where workstationName = N'{0}' and OperatorID = {1} order by ControllerID, DeviceType", 
                    Environment.MachineName, 
                    dFunctions.VelocityClient.OperatorID);
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = sbSQL.ToString();
                // Emptied so the same builder can assemble each INSERT statement in the loop.
                sbSQL.Length = 0;

                SqlDataReader sdr = cmd.ExecuteReader();
                // Example: rows (5,A), (5,A), (5,B), (8,A) start three transactions, for (5,A),
                // (5,B) and (8,A). Rows arriving unordered, such as (5,A), (5,B), (5,A), would
                // start a second transaction for (5,A).
                while (sdr.Read())
                {
                    // A new transaction starts when this row's ControllerID and DeviceType differ
                    // from the last pair begun. Rows arrive ordered by ControllerID, then DeviceType.
                    if (alControllers.Count == 0 || !alControllers[alControllers.Count - 1].Equals(sdr["ControllerID"]) || !alDeviceTypes[alDeviceTypes.Count - 1].Equals(sdr["DeviceType"]))
                    {
                        // A new transaction ID is taken from the Velocity client for each new
                        // controller and device type pair; the ID is then written into every
                        // copied row of that pair.
                        iTransactionId = dFunctions.VelocityClient.BeginTransaction();
                        alControllers.Add(sdr["ControllerID"]);
                        alDeviceTypes.Add(sdr["DeviceType"]);

                        sbSQL.AppendLine("INSERT INTO TransactionSets (TranID, ControllerID, DeviceType, DeviceID, WorkstationName, OperatorID, ServerName, PortAddr, XAddr, DTAddr)");
                        // The INSERT ... SELECT copies all temporary rows of the pair in one
                        // statement, so duplicate temporary rows in a group still reach
                        // TransactionSets, each with the shared TranID.
                        sbSQL.AppendFormat("(SELECT {0}, ControllerID, DeviceType, DeviceID, WorkstationName, OperatorID, ServerName, PortAddr, XAddr, DTAddr ", iTransactionId);
                        sbSQL.AppendLine("FROM MDGTempTransactionSets with (nolock)");
                        sbSQL.AppendFormat("WHERE workstationName = N'{0}' and OperatorID = {1} and ControllerID = {2} and DeviceType = '{3}')",
                            Environment.MachineName,
                            dFunctions.VelocityClient.OperatorID,
                            sdr["ControllerID"],
                            sdr["DeviceType"]);

                        // Statements are only collected here; they run after the reader closes,
                        // because ADO.NET does not allow another command on a connection whose
                        // reader is still open unless multiple active result sets are enabled.
                        lTransactionSetStatements.Add(sbSQL.ToString());
                        lTransactionIDs.Add(iTransactionId);
                        sbSQL.Length = 0;
                    }
                }

                sdr.Close();

                for (int iTransactionCount = 0; iTransactionCount < lTransactionSetStatements.Count; iTransactionCount++)
                {
                    // Each copy statement gets 60 seconds; the MDGTempTransactionSets rows are
                    // left in place by this method.
                    cmd.CommandTimeout = 60;
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandText = lTransactionSetStatements[iTransactionCount];
                    cmd.ExecuteNonQuery();
                }

                // IDs come back in the same order as the controller and device type pairs were
                // first met in the ordered rows.
                return lTransactionIDs;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.OptimizeTransactions: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in OptimizeTransactions: {0}", ex.Message);
                UtilityFunctions.LogError("OptimizeTransactions Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("OptimizeTransactions Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in OptimizeTransactions: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to UpdateMasterDoorGroupOnDoorGroupChange.
        /// Creates a Master Access Zone.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="oAfterMAZ">Master Access Zone containing data to be entered.</param>
        /// <param name="iReturnMAZIndex">Object containing MAZ index generated.</param>
        /// <returns>Returns the ID of the new MAZ.</returns>
        public static int CreateMasterAccessZone(DoorUtil dFunctions, MasterAccessZone oAfterMAZ, ref int iReturnMAZIndex)
        {
            ISQLConnect dbVelocity = null;
            SqlCommand cmd;

            int iMAZID = -1;
            int iMAZIndex = -1;

            try
            {
                //Open connection
                dbVelocity = dFunctions.GetConnection();
                cmd = dbVelocity.Connection.CreateCommand();

                cmd.CommandType = CommandType.StoredProcedure;
                // Finds the first master access zone row on the controller that is not in use;
                // creating a zone here means claiming that row and writing the new values into it.
                cmd.CommandText = "SL_MDG_FetchFirstNotUsedMasterAccessZonebyController";
                cmd.Parameters.AddWithValue("@ControllerID", oAfterMAZ.ControllerID);
                SqlDataReader sdr = cmd.ExecuteReader();

                // Clearing parameters while the reader is open does not affect the query, which
                // has already been sent.
                cmd.Parameters.Clear();

                // Without a free row the method throws; after wrapping, the caller sees "An
                // Exception has occurred in CreateMasterAccessZone: Cannot create anymore Master
                // Access Zones."
                if (sdr.HasRows)
                {
                    while (sdr.Read())
                    {
                        // Only the first row counts; its ID is returned and its index is passed
                        // back through the ref argument.
                        iMAZID = int.Parse(sdr["ControllerMasterAccessZoneID"].ToString());
                        iMAZIndex = int.Parse(sdr["MasterAccessZoneIndex"].ToString());
                        break;
                    }

                    sdr.Close();
                }
                else
                {
                    sdr.Close();

                    throw new Exception("Cannot create anymore Master Access Zones.");
                }

                cmd.CommandType = CommandType.StoredProcedure;
                // Same stored procedure and parameters as ChangeControllerMasterAccessZones, with
                // InUse sent as the string "1" so the claimed row is marked as used.
                cmd.CommandText = "SL_MDG_UpdateMasterAccessZone";
                cmd.Parameters.AddWithValue("@MAZID", iMAZID);
                cmd.Parameters.AddWithValue("@SAZ1", oAfterMAZ.SAZ1);
                cmd.Parameters.AddWithValue("@SAZ2", oAfterMAZ.SAZ2);
                cmd.Parameters.AddWithValue("@SAZ3", oAfterMAZ.SAZ3);
                cmd.Parameters.AddWithValue("@SAZ4", oAfterMAZ.SAZ4);
                cmd.Parameters.AddWithValue("@SAZ5", oAfterMAZ.SAZ5);
                cmd.Parameters.AddWithValue("@SAZ6", oAfterMAZ.SAZ6);
                cmd.Parameters.AddWithValue("@SAZ7", oAfterMAZ.SAZ7);
                cmd.Parameters.AddWithValue("@SAZ8", oAfterMAZ.SAZ8);
                cmd.Parameters.AddWithValue("@Tag", oAfterMAZ.Tag);
                cmd.Parameters.AddWithValue("@Alert", oAfterMAZ.Alert);
                cmd.Parameters.AddWithValue("@InUse", "1");

                cmd.ExecuteNonQuery();

                cmd.Parameters.Clear();
                // The ref argument is written only on success; if anything throws, the caller's
                // value stays as it was.
                iReturnMAZIndex = iMAZIndex;
                return iMAZID;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.CreateMasterAccessZone: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in CreateMasterAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("CreateMasterAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CreateMasterAccessZone Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in CreateMasterAccessZone: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to UpdateMasterDoorGroupOnDoorGroupChange.
        /// Deletes a Master Access Zone.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iMAZId">MAZ ID of MAZ to be deleted.</param>
        public static void DeleteMasterAccessZone(DoorUtil dFunctions, int iMAZId)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                // Removes the master access zone by ID only; this method does not remove master
                // door group links to it, which DeleteMasterDoorGroupsToMAZs does.
                cmd.CommandText = "SL_MDG_DeleteMasterAccessZone";
                cmd.Parameters.AddWithValue("@MasterAccessZoneID", iMAZId);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.DeleteMasterAccessZone: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in DeleteMasterAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("DeleteMasterAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("DeleteMasterAccessZone Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in DeleteMasterAccessZone: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to UpdateMasterDoorGroupOnDoorGroupChange.
        /// Creates a Master Door Group to MAZ record.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iMDGID">Master DoorGroup ID.</param>
        /// <param name="iMAZID">Master Access Zone ID.</param>
        public static void CreateMasterDoorGroupsToMAZs(DoorUtil dFunctions, int iMDGID, int iMAZID)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                // Links one master door group to one master access zone; the procedure is given
                // the two IDs in master door group, then zone order.
                cmd.CommandText = "SL_MDG_CreateMDGToMAZ";
                cmd.Parameters.AddWithValue("@MDGID", iMDGID);
                cmd.Parameters.AddWithValue("@MAZID", iMAZID);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.CreateMasterDoorGroupsToMAZs: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in CreateMasterDoorGroupsToMAZs: {0}", ex.Message);
                UtilityFunctions.LogError("CreateMasterDoorGroupsToMAZs Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("CreateMasterDoorGroupsToMAZs Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in CreateMasterDoorGroupsToMAZs: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to UpdateMasterDoorGroupOnDoorGroupChange.
        /// Deletes a Master Door Group to MAZ record.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iMAZId">MAZ ID of MAZ to be deleted.</param>
        /// <param name="iMasterDoorGroupID">Master Door Group ID.</param>
        public static void DeleteMasterDoorGroupsToMAZs(DoorUtil dFunctions, int iMAZId, int iMasterDoorGroupID)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = "SL_MDG_DeleteMDGToMAZ";
                cmd.Parameters.AddWithValue("@MDGID", iMasterDoorGroupID);
                cmd.Parameters.AddWithValue("@MAZID", iMAZId);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.DeleteMasterDoorGroupsToMAZs: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in DeleteMasterDoorGroupsToMAZs: {0}", ex.Message);
                UtilityFunctions.LogError("DeleteMasterDoorGroupsToMAZs Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("DeleteMasterDoorGroupsToMAZs Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in DeleteMasterDoorGroupsToMAZs: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to UpdateMasterDoorGroupOnDoorGroupChange.
        /// Reassigns a MAZ to a Controller.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iMAZId">MAZ ID of MAZ to be reassigned.</param>
        /// <param name="oAfterMAZ">Master Access Zone containing data to be entered.</param>
        public static void ChangeControllerMasterAccessZones(DoorUtil dFunctions, int iMAZId, MasterAccessZone oAfterMAZ)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = "SL_MDG_UpdateMasterAccessZone";
                cmd.Parameters.AddWithValue("@MAZID", iMAZId);
                cmd.Parameters.AddWithValue("@SAZ1", oAfterMAZ.SAZ1);
                cmd.Parameters.AddWithValue("@SAZ2", oAfterMAZ.SAZ2);
                cmd.Parameters.AddWithValue("@SAZ3", oAfterMAZ.SAZ3);
                cmd.Parameters.AddWithValue("@SAZ4", oAfterMAZ.SAZ4);
                cmd.Parameters.AddWithValue("@SAZ5", oAfterMAZ.SAZ5);
                cmd.Parameters.AddWithValue("@SAZ6", oAfterMAZ.SAZ6);
                cmd.Parameters.AddWithValue("@SAZ7", oAfterMAZ.SAZ7);
                cmd.Parameters.AddWithValue("@SAZ8", oAfterMAZ.SAZ8);
                cmd.Parameters.AddWithValue("@Tag", oAfterMAZ.Tag);
                cmd.Parameters.AddWithValue("@Alert", oAfterMAZ.Alert);
                cmd.Parameters.AddWithValue("@InUse", "1");

                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.ChangeControllerMasterAccessZones: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in ChangeControllerMasterAccessZones: {0}", ex.Message);
                UtilityFunctions.LogError("ChangeControllerMasterAccessZones Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ChangeControllerMasterAccessZones Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in ChangeControllerMasterAccessZones: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Supporting function to UpdateMasterDoorGroupOnDoorGroupChange.
        /// Compares the Sub Access Zones of a MAZ with 2 possible sets of SAZs.
        /// </summary>
        /// <param name="oBeforeMAZ">Master Access Zone containing a set of SAZs to check.</param>
        /// <param name="oAfterMAZ">Master Access Zone containing another set of SAZs to check.</param>
        /// <returns>Returns true if same, false if not same.</returns>
        public static bool CompareSAZ(MasterAccessZone oBeforeMAZ, MasterAccessZone oAfterMAZ)
        {
            if (oBeforeMAZ.SAZ1 != oAfterMAZ.SAZ1)
            {
                return false;
            }

            if (oBeforeMAZ.SAZ2 != oAfterMAZ.SAZ2)
            {
                return false;
            }

            if (oBeforeMAZ.SAZ3 != oAfterMAZ.SAZ3)
            {
                return false;
            }

            if (oBeforeMAZ.SAZ4 != oAfterMAZ.SAZ4)
            {
                return false;
            }

            if (oBeforeMAZ.SAZ5 != oAfterMAZ.SAZ5)
            {
                return false;
            }

            if (oBeforeMAZ.SAZ6 != oAfterMAZ.SAZ6)
            {
                return false;
            }

            if (oBeforeMAZ.SAZ7 != oAfterMAZ.SAZ7)
            {
                return false;
            }

            if (oBeforeMAZ.SAZ8 != oAfterMAZ.SAZ8)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Supporting function to UpdateMasterDoorGroupOnDoorGroupChange.
        /// Compares a set of SAZs with the current SAZs in a Controller to determine if such an SAZ combination already exist in the same Controller.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="oMAZ">Master Access Zone containing a set of SAZs to check.</param>
        /// <param name="iMasterAccessZoneID">Indicates if such a combination exist and return its MAZ ID.</param>
        /// <param name="iMasterAccessZoneIndex">Indicates if such a combination exist and return its Index.</param>
        /// <returns>Returns true if a matching MAZ is found, false otherwise.</returns>
        public static bool FindMatchMasterAccessZone(DoorUtil dFunctions, MasterAccessZone oMAZ, ref int iMasterAccessZoneID, ref int iMasterAccessZoneIndex)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                UtilityFunctions.LogInfo("Searching for matching master access zone......");

                //Open connection
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                StringBuilder sbSQL = new StringBuilder();
                sbSQL.AppendLine("Select * from ControllerMasterAccessZones");
                // Restricts candidates to zones on the same controller with equal Tag and Alert
                // text that are already used by a master door group; the values are formatted
                // directly into the SQL text.
                sbSQL.AppendFormat("WHERE ControllerID = {0} AND Tag = '{1}' ", oMAZ.ControllerID, oMAZ.Tag.ToString());
                sbSQL.AppendFormat("AND Alert = '{0}' AND bUsedByAnyMDG = 1", oMAZ.Alert.ToString());
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = sbSQL.ToString();
                SqlDataReader sdr = cmd.ExecuteReader();


                // Candidates are walked in the order SQL Server returns them and the first one
                // whose eight SAZs match by position wins; the ref arguments are written only when
                // a match is found.
                while (sdr.Read())
                {
                    MasterAccessZone oBeforeMAZ = new MasterAccessZone();
                    // A null SAZ column becomes an empty string and makes short.Parse throw
                    // FormatException, which the general catch wraps with its own message.
                    oBeforeMAZ.SAZ1 = short.Parse(sdr["SAZ1"].ToString());
                    oBeforeMAZ.SAZ2 = short.Parse(sdr["SAZ2"].ToString());
                    oBeforeMAZ.SAZ3 = short.Parse(sdr["SAZ3"].ToString());
                    oBeforeMAZ.SAZ4 = short.Parse(sdr["SAZ4"].ToString());
                    oBeforeMAZ.SAZ5 = short.Parse(sdr["SAZ5"].ToString());
                    oBeforeMAZ.SAZ6 = short.Parse(sdr["SAZ6"].ToString());
                    oBeforeMAZ.SAZ7 = short.Parse(sdr["SAZ7"].ToString());
                    oBeforeMAZ.SAZ8 = short.Parse(sdr["SAZ8"].ToString());

                    if (CompareSAZ(oBeforeMAZ, oMAZ))
                    {
                        UtilityFunctions.LogInfo("Matching master access zone found.");
                        iMasterAccessZoneID = int.Parse(sdr["ControllerMasterAccessZoneID"].ToString());
                        iMasterAccessZoneIndex = int.Parse(sdr["MasterAccessZoneIndex"].ToString());
                        // The reader is closed before the early return, because the finally block
                        // releases only the connection.
                        sdr.Close();
                        return true;
                    }
                }

                sdr.Close();
                UtilityFunctions.LogInfo("No matching master access zone found.");
                return false;
            }
            catch (SqlException ex)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroupSupport.FindMatchMasterAccessZone: {0}", ex.Message);
                throw ex;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in FindMatchMasterAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("FindMatchMasterAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("FindMatchMasterAccessZone Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred while checking for matching master access zones: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }
        #endregion

        #region "Locking Support"
        /// <summary>
        /// Checks if Master Door Group exists and locks the Master Door Group.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iMasterDoorGroupID">MDG ID of MDG to be locked.</param>
        /// <returns>Returns true if MDG is successfully locked, false otherwise.</returns>
        public static bool LockMasterDoorGroup(DoorUtil dFunctions, int iMasterDoorGroupID)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandText = "SL_MDG_FetchMasterDoorGroup";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@MDGID", iMasterDoorGroupID);

                // Ensure the Master Door Group exists
                SqlDataReader sdr = cmd.ExecuteReader();
                // Only row presence is used; the stored procedure's columns are never read.
                bool bMasterDoorGroupExists = sdr.HasRows;
                sdr.Close();
                cmd.Parameters.Clear();

                if (!bMasterDoorGroupExists)
                {
                    UtilityFunctions.LogInfo("Unable to lock Master Door Group ID [{0}]. The master door group does not exist.", iMasterDoorGroupID);
                    return false;
                }

                // Ensure it isn't already locked
                if (dFunctions.ComponentIsLocked((int)ComponentTypes.MasterDoorGroup, iMasterDoorGroupID, ""))
                {
                    UtilityFunctions.LogInfo("Unable to lock Master Door Group ID [{0}]. The master door group is already locked and is in use.", iMasterDoorGroupID);
                    return false;
                }

                // Lock the Master Door Group
                return dFunctions.LockComponent((int)ComponentTypes.MasterDoorGroup, iMasterDoorGroupID, "");
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in LockMasterDoorGroup: {0}", ex.Message);
                UtilityFunctions.LogError("LockMasterDoorGroup Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("LockMasterDoorGroup Exception Source: {0}", ex.Source);
                return false;
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Checks for locks and locks the credentials and function groups of a MDG.
        /// Called by UpdateMasterDoorGroupOnDoorGroupChange.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iMasterDoorGroupID">MDG ID of MDG whose credentials and function groups are to be locked.</param>
        /// <param name="sMasterDoorGroupName">MDG Name of MDG for outputting.</param>
        /// <returns>Returns true if successful, false otherwise.</returns>
        public static bool ObtainLocks(DoorUtil dFunctions, int iMasterDoorGroupID, string sMasterDoorGroupName)
        {
            ISQLConnect dbVelocity = null;
            SqlCommand cmd;
            bool bCredentialLocksExist = false;
            bool bFGLocksExist = false;

            try
            {
                // Get connection
                dbVelocity = dFunctions.GetConnection();
                cmd = dbVelocity.Connection.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                // Returns one row per credential locked for this master door group, naming the
                // operator and workstation that hold the lock.
                cmd.CommandText = "SL_MDG_AreMasterDoorGroupUserCredentialsLocked";
                cmd.Parameters.AddWithValue("@MDGID", iMasterDoorGroupID);
                SqlDataReader sdr = cmd.ExecuteReader();
                // Parameters can be cleared as soon as ExecuteReader has sent them, which frees
                // the command for the next procedure.
                cmd.Parameters.Clear();

                if (sdr.HasRows)
                {
                    bCredentialLocksExist = true;

                    // Could be multiple Controller's Credentials
                    while (sdr.Read())
                    {
                        UtilityFunctions.LogWarn("WARNING: Credential ID [{0}] locked for Master Door Group ID [{1}] by operator '{2}' on workstation '{3}'.", sdr["CredentialID"], iMasterDoorGroupID, sdr["OperatorName"], sdr["WorkstationName"]);
                    }
                }

                sdr.Close();

                // Check on locks for Function Groups
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = "SL_MDG_AreMasterDoorGroupFGsLocked";
                cmd.Parameters.AddWithValue("@MDGID", iMasterDoorGroupID);
                sdr = cmd.ExecuteReader();
                cmd.Parameters.Clear();

                if (sdr.HasRows)
                {
                    bFGLocksExist = true;

                    // Possible to have multiple Controllers
                    while (sdr.Read())
                    {
                        UtilityFunctions.LogWarn("WARNING: Function Group ID [{0}] locked for Master Door Group ID [{1}] by operator '{2}' on workstation '{3}'.", sdr["FunctiongroupID"], iMasterDoorGroupID, sdr["OperatorName"], sdr["WorkstationName"]);
                    }
                }

                sdr.Close();

                // Refuses when any lock of either kind exists; no lock is taken in that case.
                if (bFGLocksExist || bCredentialLocksExist)
                {
                    UtilityFunctions.LogInfo("Unable to obtain credential and function group locks for Master Door Group [ID={0}] '{1}'", iMasterDoorGroupID, sMasterDoorGroupName);
                    return false;
                }


                // ***************************************************************************
                // Lock User Credentials
                // ***************************************************************************
                cmd.CommandTimeout = 0;
                cmd.CommandText = "SL_MDG_LockMasterDoorGroupCredentials";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@MDGID", iMasterDoorGroupID);
                cmd.Parameters.AddWithValue("@OperatorName", Environment.UserName);
                cmd.Parameters.AddWithValue("@ComputerName", Environment.MachineName);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();

                // ***************************************************************************
                // Lock User Function Groups
                // ***************************************************************************
                cmd.CommandTimeout = 0;
                cmd.CommandText = "SL_MDG_LockMasterDoorGroupFGs";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@MDGID", iMasterDoorGroupID);
                cmd.Parameters.AddWithValue("@OperatorName", Environment.UserName);
                cmd.Parameters.AddWithValue("@ComputerName", Environment.MachineName);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();

                UtilityFunctions.LogInfo("Obtained lock for credentials and function groups relevant to Master Door Group [ID={0}] '{1}'", iMasterDoorGroupID, sMasterDoorGroupName);
                return true;
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in ObtainLocks: {0}", ex.Message);
                UtilityFunctions.LogError("ObtainLocks Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ObtainLocks Exception Source: {0}", ex.Source);
                return false;
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        /// <summary>
        /// Releases the locks held on the credentials and function groups of a MDG.
        /// Called by UpdateMasterDoorGroupOnDoorGroupChange.
        /// </summary>
        /// <param name="dFunctions">DoorUtil object of the Velocity Driver Class.</param>
        /// <param name="iMasterDoorGroupID">MDG ID of MDG whose credentials and function groups are to be unlocked.</param>
        /// <param name="sMasterDoorGroupName">MDG Name of MDG for outputting.</param>
        public static void ReleaseLocks(DoorUtil dFunctions, int iMasterDoorGroupID, string sMasterDoorGroupName)
        {
            ISQLConnect dbVelocity = null;

            try
            {
                dbVelocity = dFunctions.GetConnection();
                SqlCommand cmd = dbVelocity.Connection.CreateCommand();

                UtilityFunctions.LogInfo("Releasing locks for credentials and function groups relevant to Master Door Group [ID={0}] '{1}'......", iMasterDoorGroupID, sMasterDoorGroupName);

                // ***************************************************************************
                // Release Lock On User Credentials
                // ***************************************************************************
                cmd.CommandTimeout = 0;
                cmd.CommandText = "SL_MDG_UnLockMasterDoorGroupCredentials";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@MDGID", iMasterDoorGroupID);
                // The credential unlock sends dFunctions._winName when it is not empty and
                // Environment.UserName otherwise, while the function group unlock below always
                // sends Environment.UserName.
                cmd.Parameters.AddWithValue("@OperatorName", (dFunctions._winName != string.Empty ? dFunctions._winName : Environment.UserName ));
                cmd.Parameters.AddWithValue("@ComputerName", Environment.MachineName);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();

                // ***************************************************************************
                // Release Lock On Function Groups
                // ***************************************************************************
                cmd.CommandTimeout = 0;
                cmd.CommandText = "SL_MDG_UnLockMasterDoorGroupFGs";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@MDGID", iMasterDoorGroupID);
                cmd.Parameters.AddWithValue("@OperatorName", Environment.UserName);
                cmd.Parameters.AddWithValue("@ComputerName", Environment.MachineName);
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();

                UtilityFunctions.LogInfo("Locks released for credentials and function groups releveant to Master Door Group [ID={0}] '{1}'.", iMasterDoorGroupID, sMasterDoorGroupName);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in ReleaseLocks: {0}", ex.Message);
                UtilityFunctions.LogError("ReleaseLocks Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("ReleaseLocks Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in ReleaseLocks: " + ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(dbVelocity);
            }
        }

        #endregion
    }
}
