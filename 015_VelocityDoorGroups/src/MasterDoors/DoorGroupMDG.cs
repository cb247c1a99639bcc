/*
 * Reconciles a master door group's controller master access zones between the zones it is linked
 * to now and the zones it should end with, and queues controller downloads for each change. The
 * caller sets MasterDoorGroupID, fills _BeforeMAZ with BuildBeforeMasterAccessZone and _AfterMAZ
 * with BuildAfterMasterAccessZone, then calls SetMasterAccessZoneData. That method reuses, adopts,
 * retargets, creates or deletes zones, and it cascades credential and function group updates per
 * controller. All database work runs through the one SqlCommand the caller passes in; each step
 * overwrites its text and type and clears its parameters. Each queued download or batch gets a
 * transaction ID from the Velocity client, and those IDs collect in Transactions.
 */
namespace VelocityDoorGroups.MasterDoors
{
    using System;
    using System.Collections.Generic;
    using System.Data.SqlClient;
    using System.Text;
    using VelocityDoorGroups.AccessZones;
    using VelocityDoorGroups.FunctionGroups;
    using VelocityDoorGroups.Utilities;

    /// <summary>
    /// Holds one master door group's ID and name, the before and after zone lists compared by
    /// SetMasterAccessZoneData, and the transaction IDs produced while applying the differences.
    /// </summary>
    class DoorGroupMDG
    {
        private int _MasterDoorGroupID;
        private String _MasterDoorGroupName;
        /// <summary>
        /// Transaction IDs begun by this object. Each zone download adds one, and each function
        /// group or function-group credential batch adds one. This class only appends to the list
        /// and never clears it, so repeated runs keep adding IDs.
        /// </summary>
        private List<int> _Transactions = new List<int>();

        /// <summary>
        /// Zones the group is linked to now, one per row of SL_MDG_FetchMasterDoorGroupMAZs, so one
        /// controller can appear more than once.
        /// </summary>
        private List<MasterAccessZone> _BeforeMAZ = new List<MasterAccessZone>();
        /// <summary>
        /// Zones the group should end with, one per controller. They are built with ID and index 0,
        /// and SetMasterAccessZoneData fills both in.
        /// </summary>
        private List<MasterAccessZone> _AfterMAZ = new List<MasterAccessZone>();

        /// <summary>
        /// Source of the Velocity client (transactions, operator and server names) and of the
        /// transaction-set and parameter-packing helpers used throughout.
        /// </summary>
        private DoorUtil _DoorFunctions;

        public DoorGroupMDG(DoorUtil dFunctions)
        {
            _DoorFunctions = dFunctions;
        }

        public int MasterDoorGroupID
        {
            get { return _MasterDoorGroupID; }
            set { _MasterDoorGroupID = value; }
        }

        public String MasterDoorGroupName
        {
            get { return _MasterDoorGroupName; }
            set { _MasterDoorGroupName = value; }
        }

        /// <summary>
        /// There is no setter, but the returned list is the live one, so a caller sees each ID as
        /// soon as it is appended.
        /// </summary>
        public List<int> Transactions
        {
            get { return _Transactions; }
        }


        /// <summary>
        /// Appends one MasterAccessZone per stored zone row of the group, copying its zone ID,
        /// index, Tag, Alert and eight SAZ values. The list is not cleared first, so calling this
        /// twice duplicates every entry. Any failure is logged and rethrown as a new Exception that
        /// carries only the message.
        /// </summary>
        public void BuildBeforeMasterAccessZone(SqlCommand command)
        {
            try
            {

                UtilityFunctions.LogInfo("Setting BeforeMasterAccessZone array for Master Door Group ID [{0}]......", _MasterDoorGroupID);

                // Type and text are set at every step because the caller's single command object
                // is shared by every query in this class.
                command.CommandText = "SL_MDG_FetchMasterDoorGroupMAZs";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);

                SqlDataReader dr = command.ExecuteReader();
                // Parameters are cleared right after execution so that @MDGID is not sent again
                // with the next procedure on the same command.
                command.Parameters.Clear();

                // With no rows, _BeforeMAZ stays as it was. The reader is closed before returning
                // because SqlClient allows only one open reader per connection unless multiple
                // active result sets are enabled.
                if (!dr.HasRows)
                {
                    UtilityFunctions.LogInfo("Master Door Group '{0}' has no access zones.", _MasterDoorGroupName);
                    dr.Close();
                    return;
                }

                while (dr.Read())
                {
                    MasterAccessZone oMAZ = new MasterAccessZone();

                    // Each column is parsed from its string form. A DBNull column turns into an
                    // empty string, Parse throws on it, and the catch below handles the exception.
                    oMAZ.ControllerID = int.Parse(dr["ControllerID"].ToString());
                    //// get door group exisiting master access zone
                    oMAZ.MasterAccessZoneID = int.Parse(dr["ControllerMasterAccessZoneID"].ToString());

                    oMAZ.MasterAccessZoneIndex = int.Parse(dr["MasterAccessZoneIndex"].ToString());
                    oMAZ.Tag = bool.Parse(dr["Tag"].ToString());
                    oMAZ.Alert = bool.Parse(dr["Alert"].ToString());
                    oMAZ.SAZ1 = System.Int16.Parse(dr["SAZ1"].ToString());
                    oMAZ.SAZ2 = System.Int16.Parse(dr["SAZ2"].ToString());
                    oMAZ.SAZ3 = System.Int16.Parse(dr["SAZ3"].ToString());
                    oMAZ.SAZ4 = System.Int16.Parse(dr["SAZ4"].ToString());
                    oMAZ.SAZ5 = System.Int16.Parse(dr["SAZ5"].ToString());
                    oMAZ.SAZ6 = System.Int16.Parse(dr["SAZ6"].ToString());
                    oMAZ.SAZ7 = System.Int16.Parse(dr["SAZ7"].ToString());
                    oMAZ.SAZ8 = System.Int16.Parse(dr["SAZ8"].ToString());

                    _BeforeMAZ.Add(oMAZ);
                }

                dr.Close();
                UtilityFunctions.LogInfo("BeforeMasterAccessZone array set for Master Door Group ID [{0}].", _MasterDoorGroupID);
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in BuildBeforeMasterAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("BuildBeforeMasterAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("BuildBeforeMasterAccessZone Exception Source: {0}", ex.Source);
                // The rethrown exception keeps only the message text; the stack trace and source
                // appear only in the log lines above.
                throw new Exception("An Exception has occurred in BuildBeforeMasterAccessZone: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds the target zone list: one MasterAccessZone for each controller hosting access
        /// zones the group uses. Each entry carries the group's Tag and Alert flags and up to eight
        /// access zone indexes in SAZ1..SAZ8. ID and index start at 0 until SetMasterAccessZoneData
        /// assigns them.
        /// </summary>
        public void BuildAfterMasterAccessZone(SqlCommand command)
        {
            // Both flags stay false if the group row is missing.
            bool bTag = false;
            bool bAlert = false;

            try
            {
                UtilityFunctions.LogInfo("Setting AfterMasterAccessZone array for Master Door Group ID [{0}]......", _MasterDoorGroupID);

                // Reads the group-level Tag and Alert, which are copied to every after zone.
                command.CommandText = "SL_MDG_FetchMasterDoorGroup";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                SqlDataReader dr = command.ExecuteReader();
                command.Parameters.Clear();

                // Only the first row is used; the break ignores any others.
                while (dr.Read())
                {
                    bTag = bool.Parse(dr["Tag"].ToString());
                    bAlert = bool.Parse(dr["Alert"].ToString());
                    break;
                }
                dr.Close();


                command.CommandText = "SL_MDG_FetchSAZusedbyMDG";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);

                dr = command.ExecuteReader();
                command.Parameters.Clear();

                // get all zone of this controller
                if (!dr.HasRows)
                {
                    // With no zone rows, _AfterMAZ stays empty, and SetMasterAccessZoneData then
                    // unlinks every before zone.
                    dr.Close();
                    return;
                }


                // Controller IDs already given an entry, kept as the strings read from the reader,
                // so each controller gets exactly one after zone.
                List<String> listControllers = new List<string>();

                string sControllerid = "";
                // Slot number in SAZ1..SAZ8 for the current controller. It resets to 1 each time a
                // new controller appears.
                Int32 iSAZIndex = 1;

                while (dr.Read())
                {
                    sControllerid = dr["ControllerID"].ToString(); 
                    // Rows for one controller must arrive consecutively, because SetSAZIndex
                    // always writes to the last-added entry. Example: rows (5, zone 3), (5, zone
                    // 7), (9, zone 2) give controller 5 SAZ1=3 and SAZ2=7, and controller 9
                    // SAZ1=2.
                    if (!listControllers.Contains(sControllerid))
                    {
                        iSAZIndex = 1;

                        MasterAccessZone oMAZ = new MasterAccessZone();

                        oMAZ.ControllerID = int.Parse(dr["ControllerID"].ToString());
                        oMAZ.MasterAccessZoneID = 0;
                        oMAZ.MasterAccessZoneIndex = 0;
                        oMAZ.Tag = bTag;
                        oMAZ.Alert = bAlert;
                        // All eight slots start at zero, and slots past the controller's zone
                        // count stay zero.
                        oMAZ.SAZ1 = System.Int16.Parse("0");
                        oMAZ.SAZ2 = System.Int16.Parse("0");
                        oMAZ.SAZ3 = System.Int16.Parse("0");
                        oMAZ.SAZ4 = System.Int16.Parse("0");
                        oMAZ.SAZ5 = System.Int16.Parse("0");
                        oMAZ.SAZ6 = System.Int16.Parse("0");
                        oMAZ.SAZ7 = System.Int16.Parse("0");
                        oMAZ.SAZ8 = System.Int16.Parse("0");

                        listControllers.Add(sControllerid);
                        _AfterMAZ.Add(oMAZ);
                    }

                    // From the ninth row on one controller, iSAZIndex exceeds 8 and SetSAZIndex
                    // stores nothing, so only the first eight zones per controller are kept.
                    SetSAZIndex(iSAZIndex, System.Int16.Parse(dr["AccessZoneIndex"].ToString()));
                    iSAZIndex++;
                }

                dr.Close();

                UtilityFunctions.LogInfo("AfterMasterAccessZone array set for Master Door Group ID [{0}]......", _MasterDoorGroupID);

            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in BuildAfterMasterAccessZone: {0}", ex.Message);
                UtilityFunctions.LogError("BuildAfterMasterAccessZone Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("BuildAfterMasterAccessZone Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in BuildAfterMasterAccessZone: " + ex.Message);
            }
        }

        /// <summary>
        /// Applies the difference between _BeforeMAZ and _AfterMAZ in two passes. The first pass
        /// gives every after zone an ID. It reuses an identical before zone, adopts a match from
        /// FindMatchMasterAccessZone, retargets an unused before zone on the same controller, or
        /// creates a new zone. The second pass unlinks each before zone whose ID no after zone
        /// took, and deletes it if no other group uses it. The order matters because the second
        /// pass reads IDs the first pass wrote.
        /// </summary>
        public void SetMasterAccessZoneData(SqlCommand command)
        {
            try
            {
                UtilityFunctions.LogInfo("Setting Master Access Zone data......");

                // An empty list becomes -1. Every j < count loop still runs zero times, and the
                // later index checks give the same results as with zero (0 < -1 is false, 0 >= -1
                // is true).
                Int32 iBeforeMAZ = _BeforeMAZ.Count;

                if (iBeforeMAZ == 0)
                {
                    iBeforeMAZ = -1;
                }

                Int32 iAfterMAZ = _AfterMAZ.Count;

                if (iAfterMAZ == 0)
                {
                    iAfterMAZ = -1;
                }

                Int32 i = 0;
                Int32 iIndex = 0;

                Int32 iTempMAZId = 0;
                Int32 iTempMAZIndex = 0;

                // Becomes true when a before zone on the same controller gets no rows from
                // SL_MDG_FetchMAZusedbyOtherMDG, which makes it eligible to be retargeted.
                bool bDeleted = false;

                //Modify, Create New or Remove Master Access Zone
                for (i = 0; i < iAfterMAZ; i++)
                {
                    MasterAccessZone oAfterMAZ = _AfterMAZ[i];
                    MasterAccessZone oBeforeMAZ = null;

                    // iIndex counts the before entries passed over. It equals iBeforeMAZ when none
                    // matched. oBeforeMAZ is left on the matching entry, or on the last one
                    // examined.
                    iIndex = 0;

                    for (Int32 j = 0; j < iBeforeMAZ; j++)
                    {

                        oBeforeMAZ = _BeforeMAZ[j];

                        // A before zone matches only when CompareSAZ accepts its SAZ values and
                        // its controller, Tag and Alert all equal those of the after zone.
                        if (MasterDoorGroupSupport.CompareSAZ(oBeforeMAZ,oAfterMAZ) &&
                            oBeforeMAZ.ControllerID == oAfterMAZ.ControllerID &&
                            oBeforeMAZ.Tag == oAfterMAZ.Tag  &&
                            oBeforeMAZ.Alert == oAfterMAZ.Alert)
                        {
                            break;
                        }
                        iIndex++;
                    }

                    // Summary:
                    // Check for same zonesettings and controllerid combination
                    if (iIndex < iBeforeMAZ)
                    {
                        // An identical zone already serves this group on this controller, so its
                        // ID is kept and no download, link or credential update is made.
                        oAfterMAZ.MasterAccessZoneID = oBeforeMAZ.MasterAccessZoneID;
                        oAfterMAZ.MasterAccessZoneIndex = oAfterMAZ.MasterAccessZoneIndex;
                        UtilityFunctions.LogInfo("No need to change MasterAccessZoneID - {0}", oBeforeMAZ.MasterAccessZoneID);
                    }
                    else if (MasterDoorGroupSupport.FindMatchMasterAccessZone(_DoorFunctions, oAfterMAZ, ref iTempMAZId, ref iTempMAZIndex))
                    {
                        // FindMatchMasterAccessZone returned true and filled both ref arguments.
                        // The group is then linked to that zone, and credentials and function
                        // groups are pushed for it.
                        oAfterMAZ.MasterAccessZoneID = iTempMAZId;
                        oAfterMAZ.MasterAccessZoneIndex = iTempMAZIndex;
                    
                        // Argument order here is (group, zone); DeleteMasterDoorGroupsToMAZs in
                        // the second pass takes (zone, group).
                        MasterDoorGroupSupport.CreateMasterDoorGroupsToMAZs(_DoorFunctions, _MasterDoorGroupID, oAfterMAZ.MasterAccessZoneID);
                        UpdateCredentialAndFunctionGroup(command, oAfterMAZ);
                    }
                    else
                    {
                        // Summary:
                        // If the zone settings and controllerid combination cannot be found in the before master access zone list
                        // Attempt to check if the before master access zone can be change to the desired combination
                        // else create a new master access zone
                        bDeleted = false;

                        // Scans the before zones on the same controller. The first one for which
                        // the other-group query returns no rows is chosen and the loop stops,
                        // leaving oBeforeMAZ on it.
                        for (Int32 j = 0; j < iBeforeMAZ; j++)
                        {
                            oBeforeMAZ = _BeforeMAZ[j];
                            if (oBeforeMAZ.ControllerID == oAfterMAZ.ControllerID)
                            {
                                command.CommandType = System.Data.CommandType.StoredProcedure;
                                command.CommandText = "SL_MDG_FetchMAZusedbyOtherMDG";

                                command.Parameters.AddWithValue("@MAZID", oBeforeMAZ.MasterAccessZoneID);
                                command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);

                                SqlDataReader dr = command.ExecuteReader();
                                command.Parameters.Clear();

                                if (!dr.HasRows)
                                {
                                    bDeleted = true;
                                    dr.Close();
                                    break;
                                }

                                dr.Close();
                            }
                        }

                        // Retargeting keeps the before zone's ID and index. This branch therefore
                        // adds no link row and makes no credential or function group update; only
                        // the zone definition changes and is queued for download.
                        if (bDeleted)
                        {
                            // Summary:
                            // Change Master Access Zone Settings based on the before master access zone
                            UtilityFunctions.LogInfo("Modify existing Master Access Zone - {0}", oBeforeMAZ.MasterAccessZoneID);

                            // Update Master Access Zone of the controller.
                            MasterDoorGroupSupport.ChangeControllerMasterAccessZones(_DoorFunctions, oBeforeMAZ.MasterAccessZoneID, oAfterMAZ);

                            // Copy MAZ No.
                            oAfterMAZ.MasterAccessZoneID = oBeforeMAZ.MasterAccessZoneID;
                            oAfterMAZ.MasterAccessZoneIndex = oBeforeMAZ.MasterAccessZoneIndex;

                            // Queues the changed definition for the controller under the reused
                            // ID.
                            DownloadMasterAccessZone(oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneID);
                        }
                        else
                        {
                            // Summary:
                            // Crate new Master Access Zone setting
                            iTempMAZId = MasterDoorGroupSupport.CreateMasterAccessZone(_DoorFunctions, oAfterMAZ, ref iTempMAZIndex);
                            // CreateMasterAccessZone returns the new zone ID and fills in its
                            // index through the ref argument.
                            oAfterMAZ.MasterAccessZoneID = iTempMAZId;
                            oAfterMAZ.MasterAccessZoneIndex = iTempMAZIndex;

                            // Force ALL fields on the panel to whatever the user set them to in Velocity
                            DownloadMasterAccessZone(oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneID);

                            // Set data in database
                            if (iTempMAZId > 0)
                            {
                                // Linking and credential updates happen only for a positive new
                                // ID, while the download above is queued whatever the ID is.
                                UtilityFunctions.LogInfo("Created new Master Access Zone - {0}", iTempMAZId);
                                MasterDoorGroupSupport.CreateMasterDoorGroupsToMAZs(_DoorFunctions, _MasterDoorGroupID, oAfterMAZ.MasterAccessZoneID);
                                UpdateCredentialAndFunctionGroup(command, oAfterMAZ);
                            }
                        }
                    }

                    // Assign Master Access Zone Value to the list.
                    _AfterMAZ[i] = oAfterMAZ;
                }


                //Delete Master Door Groups To MAZs and if no Connection then Delete Master Access Zone
                for (i = 0; i < iBeforeMAZ; i++)
                {
                    // Looks for an after zone now holding this before zone's ID. iIndex reaches
                    // iAfterMAZ when none does.
                    iIndex = 0;

                    for (Int32 j = 0; j < iAfterMAZ; j++)
                    {
                        if (_AfterMAZ[j].MasterAccessZoneID == _BeforeMAZ[i].MasterAccessZoneID)
                        {
                            break;
                        }

                        iIndex++;
                    }

                    // Unmatched before zone. It is unlinked from this group. Credentials and
                    // function groups are removed only if the group has no after zone left on that
                    // controller. The zone itself is deleted only when no other group uses it.
                    if (iIndex >= iAfterMAZ)
                    {
                        // Delete MasterDoorGroupsToMAZ if no connection
                        MasterDoorGroupSupport.DeleteMasterDoorGroupsToMAZs(_DoorFunctions, _BeforeMAZ[i].MasterAccessZoneID, _MasterDoorGroupID);
                    
                        // Remove any users and function groups that are no longer assigned to a master door group...
                        DeleteUserAndFuncG(command, _BeforeMAZ[i]);

                        // Delete Master Access Zone if no connection
                        command.CommandText = "SL_MDG_FetchMAZusedbyOtherMDG";
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@MAZID", _BeforeMAZ[i].MasterAccessZoneID);
                        command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);

                        SqlDataReader dr = command.ExecuteReader();
                        command.Parameters.Clear();

                        if (!dr.HasRows)
                        {
                            dr.Close();
                            // The download is queued with the deleted zone's old ID and its
                            // controller.
                            MasterDoorGroupSupport.DeleteMasterAccessZone(_DoorFunctions, _BeforeMAZ[i].MasterAccessZoneID);
                            DownloadMasterAccessZone(_BeforeMAZ[i].ControllerID, _BeforeMAZ[i].MasterAccessZoneID);
                        }
                        else
                        {
                            dr.Close();
                        }
                    }
                }

                UtilityFunctions.LogInfo("Master Access Zone data set.");
            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in SetMasterAccessZoneData: {0}", ex.Message);
                UtilityFunctions.LogError("SetMasterAccessZoneData Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("SetMasterAccessZoneData Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in SetMasterAccessZoneData: " + ex.Message);
            }
        }

        /// <summary>
        /// Writes iAccessZoneIndex into the slot SAZ1..SAZ8 chosen by iSAZIndex, on the most
        /// recently added after zone; any other slot number changes nothing. _AfterMAZ must not be
        /// empty here, and BuildAfterMasterAccessZone adds an entry before its first call.
        /// </summary>
        private void SetSAZIndex(Int32 iSAZIndex,Int16 iAccessZoneIndex)
        {
            MasterAccessZone oMAZ = _AfterMAZ[_AfterMAZ.Count-1];

            if (iSAZIndex == 1)
            {
                oMAZ.SAZ1 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 2)
            {
                oMAZ.SAZ2 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 3)
            {
                oMAZ.SAZ3 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 4)
            {
                oMAZ.SAZ4 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 5)
            {
                oMAZ.SAZ5 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 6)
            {
                oMAZ.SAZ6 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 7)
            {
                oMAZ.SAZ7 = iAccessZoneIndex;
            }
            else if (iSAZIndex == 8)
            {
                oMAZ.SAZ8 = iAccessZoneIndex;
            }

            // The write-back stores the change in the list. It is required if MasterAccessZone is
            // a value type, because oMAZ would then be a copy.
            _AfterMAZ[_AfterMAZ.Count - 1] = oMAZ;
        }

        /// <summary>
        /// Download Master Access Zone command into Transaction Set
        /// </summary>
        /// <param name="iControllerId"></param>
        /// <param name="MAZId"></param>
        private void DownloadMasterAccessZone(int iControllerId, int MAZId)
        {
            // Each call begins its own transaction holding a single MASTER_ACCESS_ZONE row, so
            // three zone changes add three transaction IDs.
            int TransactionId = _DoorFunctions.VelocityClient.BeginTransaction();

            _DoorFunctions.InsertTransactionSet(TransactionId, iControllerId, "MASTER_ACCESS_ZONE", MAZId);

            _Transactions.Add(TransactionId);

            UtilityFunctions.LogInfo("Added command: MASTER_ACCESS_ZONE, Controller ID [{0}], MasterAccessZone ID [{1}]", iControllerId, MAZId);
        }


        /// <summary>
        /// Chooses between rezoning and adding by whether the group had any before zone on this
        /// controller. Example: with before zones on controllers 5 and 9, an after zone on 5 sends
        /// UPDATE for credentials and function groups with its new zone index. An after zone on 12
        /// sends ADD, and also adds credentials reached through function groups.
        /// </summary>
        private void UpdateCredentialAndFunctionGroup(SqlCommand command, MasterAccessZone oAfterMAZ)
        {
            UtilityFunctions.LogInfo("Beginning to update users and function groups for Controller ID [{0}]......", oAfterMAZ.ControllerID);

            Int32 i = 0;
            Int32 iBeforeMAZ = _BeforeMAZ.Count;

            // As in SetMasterAccessZoneData, -1 skips the loop, and the check below is false just
            // as it would be for zero.
            if (iBeforeMAZ == 0)
            {
                iBeforeMAZ = -1;
            }

            // i stays below iBeforeMAZ only when some before zone shares the controller.
            for (Int32 j = 0; j < iBeforeMAZ; j++)
            {
                if (_BeforeMAZ[j].ControllerID == oAfterMAZ.ControllerID)
                {
                    break;
                }
                i++;
            }

            if (i < iBeforeMAZ)
            {
                UpdateUserCredentialsInMDG(command, ModifyMethod.UPDATE, oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneIndex);

                UpdateFunctionGroups(command, ModifyMethod.UPDATE, oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneIndex);
            }
            else
            {
                UpdateUserCredentialsInMDG(command, ModifyMethod.ADD, oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneIndex);

                UpdateFunctionGroups(command, ModifyMethod.ADD, oAfterMAZ.ControllerID, oAfterMAZ.MasterAccessZoneIndex);

                UpdateUserCredentialsInFG(command, ModifyMethod.ADD, oAfterMAZ.ControllerID);
            }
        }


        /// <summary>
        /// Sets panel credential zones for the group's credentials on one controller through the
        /// batch procedure chosen by eType. It then copies one command row per qualifying
        /// credential into MDGTempTransactionSets. Each row is stamped with the controller's
        /// address fields, this machine's name, and the client's operator and server. Nothing
        /// happens when the group has no user credentials.
        /// </summary>
        private void UpdateUserCredentialsInMDG(SqlCommand command, ModifyMethod eType, Int32 iControllerId, Int32 iMAZIndex)
        {
            try
            {
                command.CommandText = "SL_MDG_FetchMasterDoorGroupUserCredentials";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);

                SqlDataReader dr = command.ExecuteReader();
                command.Parameters.Clear();

                // This query only checks for existence; its rows are never read.
                if (!dr.HasRows)
                {
                    dr.Close();
                    return;
                }

                dr.Close();


                // Only the first controller row is read. If there is none, the three address
                // fields stay empty strings.
                command.CommandText = "sp_FetchControllerInfo";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@ControllerID", iControllerId);

                String strPortAddr = "";
                String strXAddr = "";
                String strDTAddr = "";
                String strDeviceType = "";

                dr = command.ExecuteReader();
                command.Parameters.Clear();

                while (dr.Read())
                {
                    strPortAddr = dr["PortAddr"].ToString();
                    strXAddr = dr["XAddr"].ToString();
                    strDTAddr = dr["DTAddr"].ToString();
                    break;
                }
                dr.Close();

                // DELETE passes no zone, so iMAZIndex is not used for it. An eType outside these
                // three cases runs no batch and leaves DeviceType empty.
                switch (eType)
                {
                    case ModifyMethod.ADD:
                        command.CommandText = "SL_MDG_BatchCreatePanelCredentialZone";
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerId", iControllerId);
                        command.Parameters.AddWithValue("@Zone", iMAZIndex);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        strDeviceType = "ADD_CREDENTIAL";
                        break;

                    case ModifyMethod.UPDATE:
                        command.CommandText = "SL_MDG_BatchUpdatePanelCredentialZone";
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerId", iControllerId);
                        command.Parameters.AddWithValue("@Zone", iMAZIndex);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        strDeviceType = "REZONE_CREDENTIAL";
                        break;

                    case ModifyMethod.DELETE:
                        command.CommandText = "SL_MDG_BatchDeletePanelCredential";
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerID", iControllerId);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        strDeviceType = "DELETE_CREDENTIAL";
                        break;
                }


                // Rows are inserted with TranID 0 instead of an ID from BeginTransaction, and
                // nothing is added to Transactions here. The query takes distinct credentials of
                // this group that are not templates, are host-activated and have a function other
                // than 32. nolock reads without taking shared locks.
                StringBuilder sbTransSet = new StringBuilder();
                sbTransSet.AppendLine("INSERT INTO MDGTempTransactionSets (TranID, ControllerID, DeviceType, DeviceID, WorkstationName, OperatorID, ServerName, PortAddr, XAddr, DTAddr)");
                sbTransSet.AppendLine("(SELECT DISTINCT 0, @ControllerID, @DeviceType, UserCredentials.CredentialID, @WorkstationName, @OperatorID, @ServerName, @PortAddr, @XAddr, @DTAddr");
                sbTransSet.AppendLine("FROM UserCredentials with (nolock) INNER JOIN UserCredentialFunctions with (nolock) ON UserCredentials.CredentialID = UserCredentialFunctions.CredentialID");
                sbTransSet.Append("WHERE [Function] <> 32 AND MasterDoorGroupID = @MDGID AND IsTemplate = 0 AND HostIsActivated = 1)");


                // The SQL text is fixed, and every varying value goes in as a parameter.
                command.CommandText = sbTransSet.ToString();
                command.CommandType = System.Data.CommandType.Text;
                command.Parameters.AddWithValue("@ControllerID", iControllerId);
                command.Parameters.AddWithValue("@DeviceType", strDeviceType);
                command.Parameters.AddWithValue("@WorkstationName", Environment.MachineName);
                command.Parameters.AddWithValue("@OperatorID", _DoorFunctions.VelocityClient.OperatorID);
                command.Parameters.AddWithValue("@ServerName", _DoorFunctions.VelocityClient.ServerName);
                command.Parameters.AddWithValue("@PortAddr", strPortAddr);
                command.Parameters.AddWithValue("@XAddr", strXAddr);
                command.Parameters.AddWithValue("@DTAddr", strDTAddr);
                command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                command.ExecuteNonQuery();
                command.Parameters.Clear();

            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in UpdateUserCredentialsInMDG: {0}", ex.Message);
                UtilityFunctions.LogError("UpdateUserCredentialsInMDG Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("UpdateUserCredentialsInMDG Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in UpdateUserCredentialsInMDG: " + ex.Message);
            }
        }

        /// <summary>
        /// Applies eType to every function group extension of the group on one controller and
        /// queues one transaction-set row per extension. All rows share one transaction ID, which
        /// is recorded after the loop. If the group has no extensions, the method returns before
        /// any transaction is begun.
        /// </summary>
        private void UpdateFunctionGroups(SqlCommand command, ModifyMethod eType, Int32 iControllerId, Int32 iMAZIndex)
        {
            try
            {
                command.CommandText = "SL_MDG_FetchFunctionGroupExtbyMasterDoorGroup";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);

                SqlDataReader dr = command.ExecuteReader();
                command.Parameters.Clear();

                if (!dr.HasRows)
                {
                    dr.Close();
                    return;
                }

                List<FunctionGroup> listFunctionGroup = new List<FunctionGroup>();

                while (dr.Read())
                {
                    FunctionGroup oFGroup = new FunctionGroup();
                    oFGroup.FunctionGroupExtensionFunctionID = Int32.Parse(dr["FunctiongroupExtensionFunctionID"].ToString());
                    oFGroup.FunctionGroupExtensionID = Int32.Parse(dr["FunctiongroupExtensionID"].ToString());
                    oFGroup.FunctionGroupID = Int32.Parse(dr["FunctionGroupID"].ToString());
                    listFunctionGroup.Add(oFGroup);
                }
                dr.Close();

                // One transaction covers the whole batch, unlike DownloadMasterAccessZone, which
                // begins one per call.
                Int32 TransactionId = _DoorFunctions.VelocityClient.BeginTransaction();

                Int32 iVelFGIndex = 0;
                Int32 lPackedParam = -1;

                for (int i = 0; i < listFunctionGroup.Count; i++)
                {
                    switch (eType)
                    {
                        case ModifyMethod.ADD:
                            // ADD first resolves the controller-local function group index. An
                            // existing FunctionGroupIDToFGIndex row wins; otherwise the next free
                            // index is fetched and a mapping row is inserted. Example: with no
                            // mapping for group 14 on controller 5 and an allocator result of 3,
                            // the row (14, 5, 3) is written and index 3 is used.
                            iVelFGIndex = 0;

                            command.CommandText = "Select FunctionGroupIndex from FunctionGroupIDToFGIndex where FunctionGroupID = " + listFunctionGroup[i].FunctionGroupID.ToString() + " AND ControllerID = " + iControllerId.ToString();
                            command.CommandType = System.Data.CommandType.Text;

                            object objFunctionGroupIndex = command.ExecuteScalar();

                            // A missing mapping makes ExecuteScalar return null, so the index
                            // stays 0 and allocation runs below.
                            if (objFunctionGroupIndex != null)
                            {
                                iVelFGIndex = int.Parse(objFunctionGroupIndex.ToString());
                            }

                            if (iVelFGIndex == 0)
                            {
                                command.CommandText = "kek_GetNextAvailableFunctionGroupIndex";
                                command.CommandType = System.Data.CommandType.StoredProcedure;
                                command.Parameters.AddWithValue("@ControllerId", iControllerId);

                                objFunctionGroupIndex = command.ExecuteScalar();
                                command.Parameters.Clear();

                                iVelFGIndex = int.Parse(objFunctionGroupIndex.ToString());
                                // An allocator result of 0 means no index is free. The method
                                // returns at once, and the remaining extensions are not processed.
                                if (iVelFGIndex == 0)
                                {
                                    UtilityFunctions.LogWarn("No Function Group Index is available for Controller ID [{0}]", iControllerId);
                                    return;
                                }

                                command.CommandType = System.Data.CommandType.Text;
                                command.CommandText = "INSERT INTO FunctionGroupIDToFGIndex (FunctionGroupID, ControllerID, FunctionGroupIndex) Values ( " + listFunctionGroup[i].FunctionGroupID.ToString() + ", " + iControllerId.ToString() + ", " + iVelFGIndex.ToString() + ")";
                                command.ExecuteNonQuery();
                            }


                            command.CommandType = System.Data.CommandType.StoredProcedure;
                            command.CommandText = "sp_CreatePanelFunctionGroupExtensionZone";
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", listFunctionGroup[i].FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@FunctionGroupIndex", iVelFGIndex);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.Parameters.AddWithValue("@Zone", iMAZIndex);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();

                            _DoorFunctions.InsertTransactionSet(TransactionId, iControllerId, "UPDATE_FGEXTENSION", listFunctionGroup[i].FunctionGroupExtensionID);

                            UtilityFunctions.LogInfo("Added command: UPDATE_FGEXTENSION, Function Group Extension ID [{0}] to Controller ID [{1}]", listFunctionGroup[i].FunctionGroupExtensionID, iControllerId);

                            break;

                        case ModifyMethod.UPDATE:
                            // UPDATE changes only the zone of the existing panel extension and
                            // needs no index lookup.
                            command.CommandText = "sp_UpdatePanelFunctionGroupExtensionZone";
                            command.CommandType = System.Data.CommandType.StoredProcedure;
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", listFunctionGroup[i].FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.Parameters.AddWithValue("@Zone", iMAZIndex);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();

                            _DoorFunctions.InsertTransactionSet(TransactionId, iControllerId, "UPDATE_FGEXTENSION", listFunctionGroup[i].FunctionGroupExtensionID);

                            UtilityFunctions.LogInfo("Added command: UPDATE_FGEXTENSION, Function Group Extension ID [{0}] to Controller ID [{1}]", listFunctionGroup[i].FunctionGroupExtensionID, iControllerId);

                            break;

                        case ModifyMethod.DELETE:
                            iVelFGIndex = 0;
                            command.CommandText = "Select FunctionGroupIndex from FunctionGroupIDToFGIndex where FunctionGroupID = " + listFunctionGroup[i].FunctionGroupID.ToString() + " AND ControllerID = " + iControllerId.ToString();
                            command.CommandType = System.Data.CommandType.Text;
                            // DELETE needs an existing mapping row. A null result makes ToString
                            // throw, which ends in the catch.
                            iVelFGIndex = Int32.Parse(command.ExecuteScalar().ToString());

                            command.CommandText = "sp_DeletePanelFunctionGroupExtension";
                            command.CommandType = System.Data.CommandType.StoredProcedure;
                            command.Parameters.AddWithValue("@FunctionGroupExtensionFunctionId", listFunctionGroup[i].FunctionGroupExtensionFunctionID);
                            command.Parameters.AddWithValue("@ControllerId", iControllerId);
                            command.ExecuteNonQuery();
                            command.Parameters.Clear();


                            // Pack parameter
                            lPackedParam = _DoorFunctions.PackDeletedFGExtensionParam((byte)iVelFGIndex, listFunctionGroup[i].FunctionGroupExtensionID);
                            // The index is cast to byte, keeping only its low 8 bits, and
                            // PackDeletedFGExtensionParam combines it with the extension ID into
                            // the single int the transaction row carries.
                            _DoorFunctions.InsertTransactionSet(TransactionId, iControllerId, "DELETE_FGEXTENSION", lPackedParam);

                            UtilityFunctions.LogInfo("Added command: DELETE_FGEXTENSION, Function Group Extension ID [{0}] to Controller ID [{1}]", listFunctionGroup[i].FunctionGroupExtensionID, iControllerId);

                            break;
                    }
                }

                // Reached only after every extension has been processed.
                _Transactions.Add(TransactionId);

            }
            catch (Exception ex)
            {
                UtilityFunctions.LogError("An Exception has occurred in UpdateFunctionGroups: {0}", ex.Message);
                UtilityFunctions.LogError("UpdateFunctionGroups Exception Stack Trace: {0}", ex.StackTrace);
                UtilityFunctions.LogError("UpdateFunctionGroups Exception Source: {0}", ex.Source);
                throw new Exception("An Exception has occurred in UpdateFunctionGroups: " + ex.Message);
            }
        }


        /// <summary>
        /// Handles credentials the group reaches through function groups on one controller. It
        /// fetches them, runs the matching batch procedure, then queues ADD_CREDENTIAL or
        /// DELETE_CREDENTIAL for each non-template, host-activated one under one new transaction.
        /// Only ADD and DELETE do anything.
        /// </summary>
        private void UpdateUserCredentialsInFG(SqlCommand command, ModifyMethod eType, Int32 iControllerId)
        {
            try
            {
                SqlDataReader dr = null;

                switch (eType)
                {
                    case ModifyMethod.ADD:
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_FetchUserCredentialsByMasterDoorGroupThroughFGtoAdd";
                        command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                        command.Parameters.AddWithValue("@CtrlID", iControllerId);
                        dr = command.ExecuteReader();
                        command.Parameters.Clear();
                        break;

                    case ModifyMethod.DELETE:
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_FetchUserCredentialsByMasterDoorGroupThroughFGtoDelete";
                        command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                        command.Parameters.AddWithValue("@CtrlID", iControllerId);
                        dr = command.ExecuteReader();
                        command.Parameters.Clear();
                        break;
                }


                // dr stays null for any eType the switch above does not handle, so nothing runs.
                if (dr == null)
                {
                    return;
                }

                // no user found
                if (!dr.HasRows)
                {
                    dr.Close();
                    return;
                }

                // Credentials are buffered so the reader can be closed before the batch procedure
                // runs on the same connection.
                List<ModifyCredential> listCredentials = new List<ModifyCredential>();

                while (dr.Read())
                {
                    ModifyCredential oCredential = new ModifyCredential();
                    oCredential.CredentialID = Int32.Parse(dr["CredentialID"].ToString());
                    oCredential.IsHostActivated = bool.Parse(dr["HostIsActivated"].ToString());
                    oCredential.IsTemplate = bool.Parse(dr["IsTemplate"].ToString());
                    listCredentials.Add(oCredential);
                }
                dr.Close();

                switch (eType)
                {
                    case ModifyMethod.ADD:
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_BatchCreatePanelCredentialZone_FG";
                        command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerId", iControllerId);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        break;

                    case ModifyMethod.DELETE:
                        command.CommandType = System.Data.CommandType.StoredProcedure;
                        command.CommandText = "SL_MDG_BatchDeletePanelCredential_FG";
                        command.Parameters.AddWithValue("@MDGID", _MasterDoorGroupID);
                        command.Parameters.AddWithValue("@ControllerID", iControllerId);
                        command.ExecuteNonQuery();
                        command.Parameters.Clear();
                        break;
                }

                // The transaction is begun, and later recorded, even when every credential is
                // skipped.
                Int32 iTransactionId = _DoorFunctions.VelocityClient.BeginTransaction();

                for (int i = 0; i < listCredentials.Count; i++)
                {
                    switch (eType)
                    {
                        case ModifyMethod.ADD:
                            // continue moves to the next credential in the for loop. Both branches
                            // skip the same credentials: templates and those not host-activated.
                            if (listCredentials[i].IsTemplate || !listCredentials[i].IsHostActivated) continue;

                            _DoorFunctions.InsertTransactionSet(iTransactionId, iControllerId, "ADD_CREDENTIAL", listCredentials[i].CredentialID);

                            UtilityFunctions.LogInfo("Added command: ADD_CREDENTIAL, Credential ID [{0}] to Controller ID [{1}]", listCredentials[i].CredentialID, iControllerId);
                            break;

                        case ModifyMethod.DELETE:
                            if (!listCredentials[i].IsTemplate && listCredentials[i].IsHostActivated)
                            {
                                _DoorFunctions.InsertTransactionSet(iTransactionId, iControllerId, "DELETE_CREDENTIAL", listCredentials[i].CredentialID);

                                UtilityFunctions.LogInfo("Added command: DELETE_CREDENTIAL, Credential ID [{0}] to Controller ID [{1}]", listCredentials[i].CredentialID, iControllerId);
                            }
                            break;
                    }
                }

                _Transactions.Add(iTransactionId);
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
        /// Removes the group's credentials, function groups and function-group credentials from a
        /// controller only when no after zone remains there. Example: an unmatched before zone on
        /// controller 5 with an after zone still on 5 removes nothing. With no after zone on 5, all
        /// three DELETE calls run for controller 5.
        /// </summary>
        private void DeleteUserAndFuncG(SqlCommand command, MasterAccessZone oBeforeMAZ)
        {
            bool bDeleted = true;
            //after set
            Int32 iAfterMAZ = _AfterMAZ.Count;

            // -1 skips the loop just as zero would, leaving bDeleted true.
            if (iAfterMAZ == 0)
            {
                iAfterMAZ = -1;
            }

            for (Int32 j = 0; j < iAfterMAZ; j++)
            {
                if (_AfterMAZ[j].ControllerID == oBeforeMAZ.ControllerID)
                {
                    bDeleted = false;
                    break;
                }
            }

            if (bDeleted)
            {
                // The DELETE branches of the called methods do not use the zone index passed here.
                UpdateUserCredentialsInMDG(command, ModifyMethod.DELETE, oBeforeMAZ.ControllerID, oBeforeMAZ.MasterAccessZoneIndex);

                UpdateFunctionGroups(command, ModifyMethod.DELETE, oBeforeMAZ.ControllerID, oBeforeMAZ.MasterAccessZoneIndex);

                UpdateUserCredentialsInFG(command, ModifyMethod.DELETE, oBeforeMAZ.ControllerID);
            }
        }
    }
}
