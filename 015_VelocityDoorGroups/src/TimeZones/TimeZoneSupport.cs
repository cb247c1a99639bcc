/*
 * Synchronizes a generic time zone to one controller. It resolves the zone's type and
 * type-specific ID, asks a per-type stored procedure whether the controller can take it, updates
 * the controller's time zone records and queues a download through a VelocityClient transaction.
 * Master and grand master zones sync their members first: a master syncs each standard member, a
 * grand master syncs each member master and then its own standards, and a failing member stops the
 * parent from being updated or downloaded. Each Sync method takes its own connection from DoorUtil
 * and releases it in finally, while the Update helpers reuse the caller's command and therefore
 * its connection. SyncTZToController is the only public entry point.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Threading;

using VelocityDoorGroups.Utilities;
using VelocityAdapter.Exceptions;
using VelocityAdapter.CommandSets;

namespace VelocityDoorGroups.TimeZones
{
    class TimeZoneSupport
    {
        /// <summary>
        /// Selects the device type string in DownloadTimeZones. Its numeric values are unrelated to
        /// the type codes 0, 1 and 2 that SyncTZToController reads from the database.
        /// </summary>
        private enum TimeZoneType
        {
            vStandard           = 1,
            vMaster             = 3,
            vGrandMaster        = 5,

            vStandardUnload     = 6,
            vMasterUnload       = 7,
            vGrandUnload        = 8

        };

        /// <summary>
        /// Synchronizes a Time Zone to the controller.
        /// </summary>
        /// <param name="iControllerId">The controller ID</param>
        /// <param name="iTimeZoneId">The time zone ID</param>
        /// <returns>true if success</returns>
        public static bool SyncTZToController(DoorUtil dFunctions, int iControllerId, int iTimeZoneId, int bCtrTZIndex)
        {
            // Declared outside the try so the finally block can hand the connection back whether
            // the lookup, the dispatch or a nested sync failed.
            VelocityAdapter.ISQLConnect qcon = null;

            try
            {
                // The -1 defaults survive when the procedure returns no row. That sends the switch
                // to its default branch, which logs an error and returns false.
                int iType = -1;
                int iGlobalTimeZoneID = -1;

                qcon = dFunctions.GetConnection();

                // Get the global time zone ID, this will vary from reader to reader
                SqlCommand oSqlCommand = qcon.Connection.CreateCommand();
                oSqlCommand.CommandText = "sp_FetchGlobalTZIDandTZTypebyGenericTimeZoneID";
                oSqlCommand.CommandType = CommandType.StoredProcedure;
                oSqlCommand.Parameters.AddWithValue("@GenericTimeZoneID", iTimeZoneId);
                
		        SqlDataReader rd;
                rd = oSqlCommand.ExecuteReader();

                /// Clear the parameters for the next call
                oSqlCommand.Parameters.Clear();
        
		        // Only the first row is used; the break ends the loop after it.
		        while(rd.Read())
		        {
                    
			        iType				= int.Parse(rd["Type"].ToString());
                    iGlobalTimeZoneID = int.Parse(rd["GlobalTimeZoneID"].ToString());
 			        break;
		        }
		        rd.Close();
                
                // Type 0 dispatches to the standard sync, 1 to master and 2 to grand master. Each
                // branch passes the global ID from the lookup, not the generic ID the caller gave,
                // and this connection stays held until the nested call returns.
                switch( iType )
                {
                    case 0:
                        return SyncStdTZToController(dFunctions, iControllerId, iGlobalTimeZoneID, bCtrTZIndex);
                    case 1:
                        return SyncMasterTZToController(dFunctions, iControllerId, iGlobalTimeZoneID, bCtrTZIndex);
                    case 2:
                        return SyncGrandMasterTZToController(dFunctions, iControllerId, iGlobalTimeZoneID, bCtrTZIndex);
                    default:
                        UtilityFunctions.LogError("Unknown Time Zone Type for Time Zone ID [{0}]", iTimeZoneId);
                        break;
                }
		        return false;
            }
	        catch (Exception e)
	        {
                UtilityFunctions.LogError("An Exception has occurred in SyncTZToController: {0}", e.Message);
		        UtilityFunctions.LogError("SyncTZToController Exception Stack Trace: {0}", e.StackTrace);
		        UtilityFunctions.LogError("SyncTZToController Exception Source: {0}", e.Source);
		        
		        // Every exception, including ones rethrown by the nested sync methods, is logged
		        // and replaced by a new plain Exception carrying only the message, so the messages
		        // nest. For example, a failure in the standard sync arrives as 'An Exception has
		        // occurred in SyncTZToController: Exception has occurred in SyncStdTZToController:
		        // ...'.
		        throw new Exception("An Exception has occurred in SyncTZToController: " + e.Message);

	        }
            finally
            {
                dFunctions.ReleaseConnection(qcon);
            }
        }

        /// <summary>
        /// Handles the standard case by running sp_CanSyncStandardTZToController with the
        /// controller and time zone IDs. It reads back a return code plus two output values: the
        /// controller slot index and the controller time zone ID. Code 2 is the only path that
        /// updates the database and downloads to the controller.
        /// </summary>
        private static bool SyncStdTZToController(DoorUtil dFunctions, int iControllerId, int iTimeZoneId, int bCtrTZIndex)
        {
            VelocityAdapter.ISQLConnect qcon = null;

            try
            {
                qcon = dFunctions.GetConnection();

                SqlCommand sq = qcon.Connection.CreateCommand();
                sq.CommandText = "sp_CanSyncStandardTZToController";
                sq.CommandType = CommandType.StoredProcedure;
		        // The return value parameter starts as the string '0', but DbType is then forced
		        // to Int32, so the procedure's integer return replaces it after execution.
		        SqlParameter sqlRV = sq.Parameters.AddWithValue("RETURN_VALUE","0");
                sqlRV.Direction = ParameterDirection.ReturnValue;
                sqlRV.DbType = DbType.Int32;

                sq.Parameters.AddWithValue("@ControllerID", iControllerId);
		        sq.Parameters.AddWithValue("@TZID", iTimeZoneId);

                // Both output parameters are seeded the same way, and their values can only be
                // read after ExecuteNonQuery completes.
                SqlParameter sqlIndex = sq.Parameters.AddWithValue("@TZIndex","0");
                sqlIndex.Direction = ParameterDirection.Output;
                sqlIndex.DbType = DbType.Int32;
                SqlParameter sqlId = sq.Parameters.AddWithValue("@ControllerTimeZoneID","0");
                sqlId.Direction = ParameterDirection.Output;
                sqlId.DbType = DbType.Int32;

                sq.ExecuteNonQuery();

                int iIndex = -1;
                int iControllerTZId = -1;
        

                // If an output comes back NULL, its text is empty and TryParse fails. That logs a
                // warning and, because TryParse always writes its out argument, sets iIndex to 0
                // rather than leaving it at -1. The same holds for iControllerTZId below.
                if (!int.TryParse(sq.Parameters["@TZIndex"].Value.ToString(), out iIndex))
                {
                    UtilityFunctions.LogWarn("Failed to parse Time Zone Index: '{0}' - Return Value [{1}]", sq.Parameters["@TZIndex"].Value, sq.Parameters["RETURN_VALUE"].Value);
                }
                if (!int.TryParse(sq.Parameters["@ControllerTimeZoneID"].Value.ToString(), out iControllerTZId))
                {
                    UtilityFunctions.LogWarn("Failed to parse Controller Time Zone Id: '{0}' - Return Value [{1}]", sq.Parameters["@ControllerTimeZoneID"], sq.Parameters["RETURN_VALUE"].Value);
                }
                // Unlike the outputs, the return code uses int.Parse, so an unreadable value
                // throws and lands in the catch block.
                int iReturnValue = int.Parse(sq.Parameters["RETURN_VALUE"].Value.ToString());
                // Clearing the parameters lets UpdateControllerTimeZone reuse this same command
                // with its own parameter set.
                sq.Parameters.Clear();
        
		        // Code 1 returns true with no update or download, and code 2 continues to the
		        // update. Codes 99 and 100, or anything else, are logged and return false.
		        switch (iReturnValue)
		        {
			        case 1:
                        if (iIndex >= 0)
                        {
                            bCtrTZIndex = iIndex;
                        }
				        return true;
			        case 2:
                        bCtrTZIndex = iIndex;
				        // Hands over the command created on this method's connection; the finally
				        // block releases that connection only after the update returns.
				        return UpdateControllerTimeZone(dFunctions, sq, iControllerId, iTimeZoneId, iControllerTZId);
			        case 99:
                        UtilityFunctions.LogInfo("Ran out of Time Zone slots for Controller ID [{0}].", iControllerId);
				        return false;
				    case 100:
                        UtilityFunctions.LogInfo("Unable to determine controller time zone synchronization.");
				        return false;
			        default:
                        UtilityFunctions.LogError("Unknown return value in SyncStdTZToController [{0}]", iReturnValue);
				        return false;
		        }
	        }
	        catch(Exception e)
	        {
                UtilityFunctions.LogError("An Exception has occurred in SyncStdTZToController: {0}", e.Message);
		        UtilityFunctions.LogError("SyncStdTZToController Exception Stack Trace: {0}", e.StackTrace);
		        UtilityFunctions.LogError("SyncStdTZToController Exception Source: {0}", e.Source);

                throw new Exception("Exception has occurred in SyncStdTZToController: " + e.Message);
	        }
            finally
            {
                dFunctions.ReleaseConnection(qcon);
            }
        }

        /// <summary>
        /// Runs on the caller's command and connection, and first checks that the time zone row
        /// still exists. If it is gone, its links in the master and grand master mapping tables are
        /// deleted and false is returned without updating the controller or downloading. Otherwise
        /// it calls sp_UpdateControllerTimeZone and queues the download.
        /// </summary>
        private static bool UpdateControllerTimeZone(DoorUtil dFunctions, SqlCommand cmd, int iControllerId, int iTimeZoneId, int iControllerTZId)
        {       
            cmd.CommandType = CommandType.Text;
            cmd.CommandText = "Select [TimeZoneID] From TimeZones Where [TimeZoneID] = " + iTimeZoneId.ToString();
            // ExecuteScalar gives null when the SELECT finds no row, which is how a deleted time
            // zone is detected.
            object sqlRV = cmd.ExecuteScalar();
            if (sqlRV == null)
            {
                UtilityFunctions.LogInfo("Time Zone ID [{0}] no longer exists.", iTimeZoneId);

                // Time Zone no longer exists, remove it from related tables.
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = "Delete From MasterTimeZonesToTimeZones Where [TimeZoneID] = " + iTimeZoneId.ToString();
                cmd.ExecuteNonQuery();

                cmd.CommandType = CommandType.Text;
                cmd.CommandText = "Delete From GrandTimeZoneToTimeZones Where [TimeZoneID] = " + iTimeZoneId.ToString();
                cmd.ExecuteNonQuery();

                return false;
            }

            // The command type must be switched back because the existence check left it set to
            // Text.
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.CommandText = "sp_UpdateControllerTimeZone";
            cmd.Parameters.AddWithValue("@ControllerTimeZoneID", iControllerTZId);
            cmd.Parameters.AddWithValue("@TZID", iTimeZoneId);
            cmd.ExecuteNonQuery();
            cmd.Parameters.Clear();
    
	        UtilityFunctions.LogInfo("Updated Controller Time Zones - Controller Time Zone ID [{0}], Time Zone ID [{1}], Controller ID [{2}]", iControllerTZId, iTimeZoneId, iControllerId);

            // The download is queued only after the database update; exceptions from either step
            // propagate to the catch in SyncStdTZToController.
            DownloadTimeZones(dFunctions, TimeZoneType.vStandard, iControllerId, iControllerTZId);
	        return true;
        }

        /// <summary>
        /// Master counterpart of SyncStdTZToController, with the same call pattern and return-code
        /// handling but master-named procedure and parameters. Code 2 goes to
        /// UpdateControllerMasterTimeZone, and codes 99 and 100 are logged as warnings.
        /// </summary>
        private static bool SyncMasterTZToController(DoorUtil dFunctions, int iControllerId, int iTimeZoneId, int bCtrTZIndex)
        {
            VelocityAdapter.ISQLConnect qcon = null;

            try
            {
                qcon = dFunctions.GetConnection();

                SqlCommand sq = qcon.Connection.CreateCommand();
                sq.CommandText = "sp_CanSyncMasterTZToController";
                sq.CommandType = CommandType.StoredProcedure;
		        SqlParameter sqlRV = sq.Parameters.AddWithValue("RETURN_VALUE","0");
                sqlRV.Direction = ParameterDirection.ReturnValue;
                sqlRV.DbType = DbType.Int32;

                sq.Parameters.AddWithValue("@ControllerID", iControllerId);
		        sq.Parameters.AddWithValue("@MasterTZID", iTimeZoneId);

                SqlParameter sqlIndex = sq.Parameters.AddWithValue("@MasterTZIndex","0");
                sqlIndex.Direction = ParameterDirection.Output;
                sqlIndex.DbType = DbType.Int32;
                SqlParameter sqlId = sq.Parameters.AddWithValue("@ControllerMTZID","0");
                sqlId.Direction = ParameterDirection.Output;
                sqlId.DbType = DbType.Int32;

                sq.ExecuteNonQuery();

                int iIndex = -1;
                int iControllerTZId = -1;
        
                if (!int.TryParse(sq.Parameters["@MasterTZIndex"].Value.ToString(), out iIndex))
                {
                    UtilityFunctions.LogWarn("Failed to parse Master Time Zone Index: '{0}' - Return Value [{1}]", sq.Parameters["@MasterTZIndex"].Value, sq.Parameters["RETURN_VALUE"].Value);
                }
                if (!int.TryParse(sq.Parameters["@ControllerMTZID"].Value.ToString(), out iControllerTZId))
                {
                    UtilityFunctions.LogWarn("Failed to parse Controller Master Time Zone Id: '{0}' - Return Value [{1}]", sq.Parameters["@ControllerMTZID"].Value, sq.Parameters["RETURN_VALUE"].Value);
                }
                int iReturnValue = int.Parse(sq.Parameters["RETURN_VALUE"].Value.ToString());
                sq.Parameters.Clear();
        
		        switch (iReturnValue)
		        {
			        case 1:
                        if (iIndex >= 0)
                        {
                            bCtrTZIndex = iIndex;
                        }
				        return true;
			        case 2:
                        bCtrTZIndex = iIndex;
                        return UpdateControllerMasterTimeZone(dFunctions, sq, iControllerId, iTimeZoneId, iControllerTZId);
			        case 99:
                        UtilityFunctions.LogWarn("Ran out of Master Time Zone slots for Controller ID [{0}].", iControllerId);
				        return false;
				    case 100:
                        UtilityFunctions.LogWarn("Unable to determine controller time zone synchronization.");
				        return false;
			        default:
                        UtilityFunctions.LogError("Unknown return value in SyncMasterTZToController [{0}]", iReturnValue);
				        return false;
		        }

	        }
	        catch (Exception e)
	        {
                // The log entry and the rethrown message both carry the controller and master IDs,
                // unlike the standard and grand master versions.
                UtilityFunctions.LogError("An Exception has occurred in SyncMasterTZToController Controller ID [{0}], Master Access Zone ID [{1}]): {2}", iControllerId, iTimeZoneId, e.Message);
		        UtilityFunctions.LogError("SyncMasterTZToController Exception Stack Trace: {0}", e.StackTrace);
		        UtilityFunctions.LogError("SyncMasterTZToController Exception Source: {0}", e.Source);

                throw new Exception("An Exception has occurred in SyncMasterTZToController (ControllerID=[" + iControllerId.ToString() + "], MasterAccessZoneID=[" + iTimeZoneId.ToString() + "]): " + e.Message);

	        }
            finally
            {
                dFunctions.ReleaseConnection(qcon);
            }
        }

        /// <summary>
        /// Syncs every standard member first. If none failed, it rechecks that the master still
        /// exists, updates the controller's master record and queues its download. Each member sync
        /// opens its own connection through SyncStdTZToController while this command's reader stays
        /// open on the caller's connection.
        /// </summary>
        private static bool UpdateControllerMasterTimeZone(DoorUtil dFunctions, SqlCommand cmd, int iControllerId, int iTimeZoneId, int iControllerTZId)
        {
            bool syncFailure = false;
            // 255 is passed as the index argument to each member sync, and nothing reads a value
            // back from it.
            int tzIndex = 255;
            cmd.CommandText = "sp_FetchTZIDbyMasterTZID";
            cmd.CommandType = CommandType.StoredProcedure;

            cmd.Parameters.AddWithValue("@MasterTZID", iTimeZoneId);

            SqlDataReader rd;
            rd = cmd.ExecuteReader();

            /// Clear the parameters for the next call
            cmd.Parameters.Clear();
	
	        while(rd.Read())
	        {
		        // The first member that returns false stops the loop and blocks the master update.
		        // An exception from a member is not caught here and reaches the catch in
		        // SyncMasterTZToController.
		        if (!SyncStdTZToController(dFunctions, iControllerId, int.Parse(rd["TimeZoneID"].ToString()), tzIndex ))
		        {
			        syncFailure = true;
			        break;
		        }
	        }

	        // The reader must be closed before the command runs again, because a connection with
	        // an open data reader rejects further commands unless multiple active result sets are
	        // enabled.
	        rd.Close();
        
	        if (!syncFailure)
	        {
                cmd.CommandType = CommandType.Text;
                // If the master row was deleted in the meantime, only its grand master links are
                // removed and false is returned, even though the members were already synced.
                cmd.CommandText = "Select [MasterTimeZoneID] From MasterTimeZones Where [MasterTimeZoneID] = " + iTimeZoneId.ToString();
                object sqlRV = cmd.ExecuteScalar();
                if (sqlRV == null)
                {
                    UtilityFunctions.LogInfo("Master Time Zone ID [{0}] no longer exists.", iTimeZoneId);

                    // Master Time Zone no longer exists, remove it from related tables.
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandText = "Delete From GrandTimeZoneToMasterTimeZones Where [MasterTimeZoneID] = " + iTimeZoneId.ToString();
                    cmd.ExecuteNonQuery();
                    
                    return false;
                }

                // Looks up this controller's existing record for the master. When one exists, its
                // ID replaces the one from the procedure's output; for example, an output of 0
                // with an existing row 14 updates and downloads 14. With no row, the output value
                // is kept.
                cmd.CommandText = "Select [ControllerMasterTimeZoneID] From [ControllerMasterTimeZones] Where [ControllerID] = " + iControllerId.ToString() + " AND [MasterTimeZoneID] = " + iTimeZoneId.ToString();
                cmd.CommandType = CommandType.Text;
                object oControllerTzId = cmd.ExecuteScalar();
                if (oControllerTzId != null)
                {
                    iControllerTZId = int.Parse(oControllerTzId.ToString());
                }

		        cmd.CommandText = "sp_UpdateControllerMasterTimeZone";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@ControllerMasterTimeZoneID", iControllerTZId);
		        cmd.Parameters.AddWithValue("@MasterTZID", iTimeZoneId);
                cmd.ExecuteNonQuery();
	
		        cmd.Parameters.Clear();

		        UtilityFunctions.LogInfo("Updated Controller Master Time Zones - Controller Master Time Zone ID [{0}], Master Time Zone ID [{1}], Controller ID [{2}].", iControllerTZId, iTimeZoneId, iControllerId);
		        
                DownloadTimeZones(dFunctions, TimeZoneType.vMaster, iControllerId, iControllerTZId);

		        // Blocks the calling thread for two seconds after each master download, so a grand
		        // master with three member masters spends at least six seconds here.
		        Thread.Sleep(2000);

		        return true;
	        }
            // Reached only when a member sync returned false.
            return false;
        }



        /// <summary>
        /// Grand master counterpart of SyncStdTZToController, with the same return-code handling
        /// but grand-master-named procedure and parameters; code 2 goes to
        /// UpdateControllerGrandMasterTimeZone.
        /// </summary>
        private static bool SyncGrandMasterTZToController(DoorUtil dFunctions, int iControllerId, int iTimeZoneId, int bCtrTZIndex)
        {
            VelocityAdapter.ISQLConnect qcon = null;

            try
            {
                qcon = dFunctions.GetConnection();

                SqlCommand sq = qcon.Connection.CreateCommand();
                sq.CommandText = "sp_CanSyncGrandMasterTZToController";
                sq.CommandType = CommandType.StoredProcedure;
		        SqlParameter sqlRV = sq.Parameters.AddWithValue("RETURN_VALUE","0");
                sqlRV.Direction = ParameterDirection.ReturnValue;
                sqlRV.DbType = DbType.Int32;

                sq.Parameters.AddWithValue("@ControllerID", iControllerId);
		        sq.Parameters.AddWithValue("@GMTZID", iTimeZoneId);

                SqlParameter sqlIndex = sq.Parameters.AddWithValue("@GMTZIndex","0");
                sqlIndex.Direction = ParameterDirection.Output;
                sqlIndex.DbType = DbType.Int32;
                SqlParameter sqlId = sq.Parameters.AddWithValue("@ControllerGMTZID","0");
                sqlId.Direction = ParameterDirection.Output;
                sqlId.DbType = DbType.Int32;

                sq.ExecuteNonQuery();

                int iIndex = -1;
                int iControllerTZId = -1;
        
                if (!int.TryParse(sq.Parameters["@GMTZIndex"].Value.ToString(), out iIndex))
                {
                    UtilityFunctions.LogWarn("Failed to parse Grand Master Time Zone Index: '{0}' - Return Value [{1}]", sq.Parameters["@GMTZIndex"].Value, sq.Parameters["RETURN_VALUE"].Value);
                }
                if (!int.TryParse(sq.Parameters["@ControllerGMTZID"].Value.ToString(), out iControllerTZId))
                {
                    UtilityFunctions.LogWarn("Failed to parse Controller Grand Master Time Zone Id: '{0}' - Return Value [{1}]", sq.Parameters["@ControllerGMTZID"].Value, sq.Parameters["RETURN_VALUE"].Value);
                }
                int iReturnValue = int.Parse(sq.Parameters["RETURN_VALUE"].Value.ToString());
                sq.Parameters.Clear();
        
		        switch (iReturnValue)
		        {
			        case 1:
                        if (iIndex >= 0)
                        {
                            bCtrTZIndex = iIndex;
                        }
				        return true;
			        case 2:
                        bCtrTZIndex = iIndex;
                        return UpdateControllerGrandMasterTimeZone(dFunctions, sq, iControllerId, iTimeZoneId, iControllerTZId);
			        case 99:
                        UtilityFunctions.LogWarn("Ran out of Grand Master Time Zone slots for Controller ID [{0}].", iControllerId);
				        return false;
				    case 100:
                        UtilityFunctions.LogWarn("Unable to determine controller time zone synchronization.");
				        return false;
			        default:
                        UtilityFunctions.LogError("Unknown return value in SyncGrandMasterTZToController [{0}]", iReturnValue);
				        return false;
		        }

	        }
	        catch (Exception e)
	        {
                UtilityFunctions.LogError("An Exception has occurred in SyncGrandMasterTZToController: {0}", e.Message);
		        UtilityFunctions.LogError("SyncGrandMasterTZToController Exception Stack Trace: {0}", e.StackTrace);
		        UtilityFunctions.LogError("SyncGrandMasterTZToController Exception Source: {0}", e.Source);

                throw new Exception("An Exception has occurred in SyncGrandMasterTZToController: " + e.Message);
	        }
            finally
            {
                dFunctions.ReleaseConnection(qcon);
            }
        }

        /// <summary>
        /// Syncs every member master, each of which syncs its own standard members, then every
        /// direct standard member. Only if all succeeded does it update the controller's grand
        /// master record and queue its download. The standard pass runs even when the master pass
        /// already set syncFailure, and a failure in either pass blocks the final update.
        /// </summary>
        private static bool UpdateControllerGrandMasterTimeZone(DoorUtil dFunctions, SqlCommand oSqlCommand, int iControllerId, int iTimeZoneId, int iControllerTZId)
        {
            bool syncFailure = false;
            // Passed as the index argument to every member sync, as in the master helper.
            int tzIndex = 255;

            // Given a grand master time zone id, loop through all the
            // master time zones that belong
            oSqlCommand.CommandText = "sp_FetchMasterTZIDbyGrandMasterTZID";
            oSqlCommand.CommandType = CommandType.StoredProcedure;

            oSqlCommand.Parameters.AddWithValue("@GrandTZID",iTimeZoneId);

            SqlDataReader rd;
	        rd = oSqlCommand.ExecuteReader();

            /// Clear the parameters for the next call
            oSqlCommand.Parameters.Clear();
	
	        while(rd.Read())
	        {
		        if(!SyncMasterTZToController(dFunctions, iControllerId, int.Parse(rd["MasterTimeZoneID"].ToString()), tzIndex ))
		        {
			        syncFailure = true;
			        break;
		        }
	        }
	        // Closed before the command is reused for the second fetch on the same connection.
	        rd.Close();
	
	        // Master time zones done, now handle Standard
            oSqlCommand.CommandText = "sp_FetchTZIDbyGrandMasterTZID";
            oSqlCommand.CommandType = CommandType.StoredProcedure;

            oSqlCommand.Parameters.AddWithValue("@GrandTZID", iTimeZoneId);

	        rd = oSqlCommand.ExecuteReader();

            /// Clear the parameters for the next call
            oSqlCommand.Parameters.Clear();
	
	        while(rd.Read())
	        {
		        if( !SyncStdTZToController(dFunctions, iControllerId, int.Parse(rd["TimeZoneID"].ToString()), tzIndex  ))
		        {
			        syncFailure = true;
			        break;
		        }
	        }
	        rd.Close();

	        // Unlike the master helper, there is no existence recheck and no lookup of an existing
	        // controller row. The ID from the procedure's output is used as is, and no sleep
	        // follows the download.
	        if (!syncFailure )
	        {
                oSqlCommand.CommandText = "sp_UpdateControllerGrandMasterTimeZone";
                oSqlCommand.CommandType = CommandType.StoredProcedure;
                oSqlCommand.Parameters.AddWithValue("@ControllerGrandMasterTimeZoneID", iControllerTZId);
		        oSqlCommand.Parameters.AddWithValue("@GrandTZID", iTimeZoneId);

                oSqlCommand.ExecuteNonQuery();
	
		        oSqlCommand.Parameters.Clear();

		        UtilityFunctions.LogInfo("Updated Controller Grand Master Time Zones - Controller Grand Master Time Zone ID [{0}], Grand Master Time Zone ID [{1}], Controller ID [{2}].", iControllerTZId, iTimeZoneId, iControllerId);
		        DownloadTimeZones(dFunctions, TimeZoneType.vGrandMaster, iControllerId, iControllerTZId);
		        return true;
	        }

            return false;
        }

        /// <summary>
        /// Sends time zones to the controller
        /// </summary>
        /// <param name="iTZType"></param>
        /// <param name="iControllerId"></param>
        /// <param name="ControllerTZId"></param>
        private static void DownloadTimeZones(DoorUtil dFunctions, TimeZoneType iTZType, int iControllerId, int ControllerTZId)
        {
            // Queues one command set for the controller inside a VelocityClient transaction. The
            // set's ID is the controller-side time zone ID as text, and its device type follows
            // the time zone kind; for example, a master with ID 14 gives '14' and
            // 'Master_Time_Zone'. EndTransaction finishes the transaction opened here using the
            // same ID.
            int iTransactionId = dFunctions.VelocityClient.BeginTransaction();
            VelocityAdapter.Controllers.IController tempController = 
                dFunctions.VelocityClient.GetControllerById( iControllerId);

            VelocityAdapter.CommandSets.ICommandSet tempTimeZone = dFunctions.VelocityClient.GetCommandSet();

            // Any other enum value leaves CommandSetID and DeviceType as GetCommandSet returned
            // them.
            switch (iTZType)
            {
                case TimeZoneType.vStandard:
                    tempTimeZone.CommandSetID = ControllerTZId.ToString();
                    tempTimeZone.DeviceType = "Time_Zone";
                    break;
                case TimeZoneType.vMaster:
                    tempTimeZone.CommandSetID = ControllerTZId.ToString();
                    tempTimeZone.DeviceType = "Master_Time_Zone";
                    break;
                case TimeZoneType.vGrandMaster:
                    tempTimeZone.CommandSetID = ControllerTZId.ToString();
                    tempTimeZone.DeviceType = "Grand_Master_Time_Zone";
                    break;
            }


            System.Collections.ArrayList arrc = new System.Collections.ArrayList();
            // The command set is attached to the controller object, and that controller is what
            // EndTransaction receives in the list.
            tempController.CommandSets.Add(tempTimeZone);
            arrc.Add(tempController);
            dFunctions.VelocityClient.EndTransaction(iTransactionId, arrc);

        }  


    }
}
