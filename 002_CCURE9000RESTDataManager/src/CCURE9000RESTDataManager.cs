/*
 * Runs the CCURE sync for the local tables: a full sync, a partial sync and a single-table sync,
 * plus a helper for the companies table. Each entry point first opens a session with BeginSession,
 * then creates fresh lists and calls the pulls in a fixed order. Most later steps run only while
 * the shared boolean result is still true, so the first failure stops the chain and leaves its
 * text in sErr. Most pulls go through UpdateGeneric, which gets a remote object type, a local
 * table name, updated and removed event delegates, a mapper and display properties. Company pulls
 * can also collect visitor company ids, which the user pull then consumes.
 */
using DataManagerBase;
using RestSharp;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using Ralvaria.Models;
using Ralvaria.Utilities;
using static DataManagerBase.modDataManagerEnums;
using Ralvaria.Forms;
using System.Data.SqlClient;
using Ralvaria.Utilities.Logging;

namespace CCURE9000RESTDataManager
{
    public partial class CCURE9000RESTDataManager : cBaseDataManager
    {
        /// <summary>
        /// Syncs the one table named by listName and returns false if the session cannot be opened
        /// or the chosen pull fails. The error text is left in sErr. oPreviousSyncData is not read
        /// or written here.
        /// </summary>
        public override bool UpdateSingleTable(object sender, LISTS listName, bool bPartial, ref string sErr, ref object oPreviousSyncData)
        {
            RaiseLoggedEvent("Starting Single Table Sync: " + DateTime.Now.ToLongTimeString(), LOG_TYPE.STATUS);
            // If the session fails, the method returns before any list is built, so every case
            // below starts with result already true.
            var result = BeginSession(ref sErr);
            if (!result)
            {
                RaiseLoggedEvent("Unable to connect to CCURE due to error: " + sErr, LOG_TYPE.ERROR);
                return result;
            }

            // Only the lists that belong to the chosen case get used. Each one is passed by
            // reference to the pull that fills it, and all are discarded when the method returns.
            var lstCredentials = new List<BaseData>();
            var lstClearances = new List<BaseData>();
            var lstPersonnelTypes = new List<BaseData>();
            var lstUsers = new List<string>();
            var lstGroupsUsers = new List<BaseData>();
            var lstGroupsReaders = new List<BaseData>();
            var lstGroupsZones = new List<BaseData>();
            var lstTimezones = new List<BaseData>();
            var lstTimezoneIntervals = new List<BaseData>();
            var lstDoors = new List<BaseData>();
            var lstReaders = new List<BaseData>();
            var lstZones = new List<BaseData>();
            var lstPictures = new List<BaseData>();

            try
            {
                switch (listName)
                {
                    // Base runs the whole full sync. UpdateTables opens its own session again and
                    // logs its own success or failure.
                    case modDataManagerEnums.LISTS.Base:
                        result = UpdateTables(sender);
                        break;
                    case modDataManagerEnums.LISTS.zones:
                        // UpdateGeneric takes its mapper in one of two positions: MapZone goes in
                        // the first slot, with null in the second. Other tables use the second
                        // slot (for example MapDoor or MapBadge), so keep each mapper where it is
                        // when copying a call.
                        result = UpdateGeneric("LanneDex.NextGen.Common.SecurityObjects.Area", "zones", new RaiseUpdated(RaiseZonesUpdated), new RaiseRemoved(RaiseZonesRemoved), bPartial, ref lstZones, ref sErr, MapZone, null, m_lZoneDisplayProperties);  
                        break;
                    case modDataManagerEnums.LISTS.groups:
                        if (result)
                            result = UpdateGeneric("Clearance", "groups", new RaiseUpdated(RaiseGroupsUpdated), new RaiseRemoved(RaiseGroupsRemoved), bPartial, ref lstClearances, ref sErr, MapGroup, null, m_lGroupDisplayProperties);
                        break;
                    case modDataManagerEnums.LISTS.groups_users:
                        // In split sync the clearance-to-user links are pulled one clearance at a
                        // time instead of in a single request. The clearances are fetched first to
                        // get the ids to loop over.
                        if (m_bSplitSync)
                        {
                            // The timestamp is taken before any pull starts, so the stored
                            // last-modified value marks the start of this sync rather than its
                            // end.
                            DateTime lastSyncTime = DateTime.Now;
                            RaiseLoggedEvent("Split sync enabled, so pull groups.", LOG_TYPE.INFO);
                            // Clearances are always pulled with bPartial false here, whatever the
                            // caller asked for. This gives the loop below the complete set of
                            // clearance ids.
                            result = UpdateGeneric("Clearance", "groups", new RaiseUpdated(RaiseGroupsUpdated), new RaiseRemoved(RaiseGroupsRemoved), false, ref lstClearances, ref sErr, MapGroup, null, m_lGroupDisplayProperties);
                            // If the clearance pull failed, the first pass through the loop breaks
                            // at once. With no clearances the loop body never runs, and
                            // lstGroupsUsers stays as it was.
                            foreach (BaseData clearance in lstClearances)
                            {
                                if (!result) break;
                                // The last argument limits the pull to one clearance, using its
                                // external_id with the prefix stripped by RemoveDMPrefix. The same
                                // lstGroupsUsers is passed by reference on every pass.
                                result = UpdateGeneric("Personnel Clearance Pair Not Expiring", "groups_users", new RaiseUpdated(RaiseGroupsUsersUpdated), new RaiseRemoved(RaiseGroupsUsersRemoved), bPartial, ref lstGroupsUsers, ref sErr, null, MapGroupUser, m_lGroupUserDisplayProperties, RemoveDMPrefix(clearance.external_id));
                            }
                            if (result)
                            {
                                // Deletions are worked out once, after every clearance has been
                                // pulled. That way GetDeletedRecords sees the list gathered over
                                // all passes rather than one clearance's rows.
                                if (!bPartial)
                                {
                                    var deletedRecords = GetDeletedRecords("groups_users", lstGroupsUsers, true, null);
                                    if (deletedRecords != null && deletedRecords.Count > 0)
                                        RaiseGroupsUsersRemoved(deletedRecords);
                                    deletedRecords.Clear();
                                }
                                // The key is built from the table name plus a suffix. The time is
                                // stored in both m_dlastModifiedTimes and m_htSettings and then
                                // announced through RaiseTableStateChangedFromDataManager. This
                                // runs for partial syncs too.
                                string lastModifiedIdentifier = "groups_users_last_modified";
                                m_dlastModifiedTimes[lastModifiedIdentifier] = lastSyncTime;
                                m_htSettings[lastModifiedIdentifier] = m_dlastModifiedTimes[lastModifiedIdentifier];
                                RaiseTableStateChangedFromDataManager(lastModifiedIdentifier, m_dlastModifiedTimes[lastModifiedIdentifier]);
                            }
                        }
                        else
                        {
                            // Without split sync, a single pull with no clearance filter covers
                            // all clearance-to-user links.
                            if (result)
                                result = UpdateGeneric("Personnel Clearance Pair Not Expiring", "groups_users", new RaiseUpdated(RaiseGroupsUsersUpdated), new RaiseRemoved(RaiseGroupsUsersRemoved), bPartial, ref lstGroupsUsers, ref sErr, null, MapGroupUser, m_lGroupUserDisplayProperties);
                        }
                        break;
                    case modDataManagerEnums.LISTS.groups_readers:
                        // This follows the same split pattern as groups_users, but for "Clearance
                        // Item" records mapped with MapGroupReader.
                        if (m_bSplitSync)
                        {
                            DateTime lastSyncTime = DateTime.Now;
                            RaiseLoggedEvent("Split sync enabled, so pull groups.", LOG_TYPE.INFO);
                            // As above, clearances are pulled in full (bPartial false) so that
                            // every clearance id is known before the per-clearance pulls.
                            result = UpdateGeneric("Clearance", "groups", new RaiseUpdated(RaiseGroupsUpdated), new RaiseRemoved(RaiseGroupsRemoved), false, ref lstClearances, ref sErr, MapGroup, null, m_lGroupDisplayProperties);
                            foreach (BaseData clearance in lstClearances)
                            {
                                if (result)
                                    result = UpdateGeneric("Clearance Item", "groups_readers", new RaiseUpdated(RaiseGroupsReadersUpdated), new RaiseRemoved(RaiseGroupsReadersRemoved), bPartial, ref lstGroupsReaders, ref sErr, null, MapGroupReader, m_lGroupItemsDisplayProperties, RemoveDMPrefix(clearance.external_id));
                            }
                            // Deletion detection runs only for a non-partial sync and only when
                            // every per-clearance pull succeeded.
                            if (result && !bPartial)
                            {
                                var deletedRecords = GetDeletedRecords("groups_readers", lstGroupsReaders, true, null);
                                if (deletedRecords != null && deletedRecords.Count > 0)
                                    RaiseGroupsReadersRemoved(deletedRecords);
                                deletedRecords.Clear();
                            }
                            // The stored timestamp is updated whenever the pulls succeeded,
                            // whether or not deletions were checked.
                            if (result)
                            {
                                string lastModifiedIdentifier = "groups_readers_last_modified";
                                m_dlastModifiedTimes[lastModifiedIdentifier] = lastSyncTime;
                                m_htSettings[lastModifiedIdentifier] = m_dlastModifiedTimes[lastModifiedIdentifier];
                                RaiseTableStateChangedFromDataManager(lastModifiedIdentifier, m_dlastModifiedTimes[lastModifiedIdentifier]);
                            }
                        }
                        else
                        {
                            if (result)
                                result = UpdateGeneric("Clearance Item", "groups_readers", new RaiseUpdated(RaiseGroupsReadersUpdated), new RaiseRemoved(RaiseGroupsReadersRemoved), bPartial, ref lstGroupsReaders, ref sErr, null, MapGroupReader, m_lGroupItemsDisplayProperties);
                        }
                        break;
                    case modDataManagerEnums.LISTS.groups_zones:
                        // This is the zone variant of the split pattern. It uses the same
                        // "Clearance Item" object type as groups_readers, but with MapGroupZone
                        // and the groups_zones table.
                        if (m_bSplitSync)
                        {
                            DateTime lastSyncTime = DateTime.Now;
                            RaiseLoggedEvent("Split sync enabled, so pull groups.", LOG_TYPE.INFO);
                            if (result)
                                result = UpdateGeneric("Clearance", "groups", new RaiseUpdated(RaiseGroupsUpdated), new RaiseRemoved(RaiseGroupsRemoved), false, ref lstClearances, ref sErr, MapGroup, null, m_lGroupDisplayProperties);
                            foreach (BaseData clearance in lstClearances)
                            {
                                if (result)
                                    result = UpdateGeneric("Clearance Item", "groups_zones", new RaiseUpdated(RaiseGroupsZonesUpdated), new RaiseRemoved(RaiseGroupsZonesRemoved), bPartial, ref lstGroupsZones, ref sErr, null, MapGroupZone, m_lGroupItemsDisplayProperties, RemoveDMPrefix(clearance.external_id));
                            }
                            // Deletions are checked over the list gathered for all clearances, and
                            // only when the sync is not partial.
                            if (result && !bPartial)
                            {
                                var deletedRecords = GetDeletedRecords("groups_zones", lstGroupsZones, true, null);
                                if (deletedRecords != null && deletedRecords.Count > 0)
                                    RaiseGroupsZonesRemoved(deletedRecords);
                            }
                            if (result)
                            {
                                string lastModifiedIdentifier = "groups_zones_last_modified";
                                m_dlastModifiedTimes[lastModifiedIdentifier] = lastSyncTime;
                                m_htSettings[lastModifiedIdentifier] = m_dlastModifiedTimes[lastModifiedIdentifier];
                                RaiseTableStateChangedFromDataManager(lastModifiedIdentifier, m_dlastModifiedTimes[lastModifiedIdentifier]);
                            }
                        }
                        else
                        {
                            if (result)
                                result = UpdateGeneric("Clearance Item", "groups_zones", new RaiseUpdated(RaiseGroupsZonesUpdated), new RaiseRemoved(RaiseGroupsZonesRemoved), bPartial, ref lstGroupsZones, ref sErr, null, MapGroupZone, m_lGroupItemsDisplayProperties);
                        }
                        break;
                    // In this path lstUsers is still empty, because only the companies case passes
                    // it to UpdateCompanies. After the users are pulled, the clearance user
                    // profiles are refreshed.
                    case modDataManagerEnums.LISTS.users:
                        if (result)
                            result = UpdateUsers(bPartial, lstUsers, ref sErr);
                        if (result)
                            result = UpdateClearanceUserProfiles(ref sErr);
                        break;
                    case modDataManagerEnums.LISTS.badges:
                        if (result)
                            result = UpdateGeneric("Credential", "badges", new RaiseUpdated(RaiseBadgesUpdated), new RaiseRemoved(RaiseBadgesRemoved), bPartial, ref lstCredentials, ref sErr, null, MapBadge, m_lBadgeDisplayProperties);
                        break;
                    case modDataManagerEnums.LISTS.readers:
                        result = UpdateGeneric("Reader", "readers", new RaiseUpdated(RaiseReadersUpdated), new RaiseRemoved(RaiseReadersRemoved), bPartial, ref lstReaders, ref sErr, MapReader, null, m_lReaderDisplayProperties);
                        break;
                    case modDataManagerEnums.LISTS.companies:
                        // singleSync is true, so UpdateCompanies does not build the visitor
                        // company list. It logs a notice instead if companies are turned off.
                        result = UpdateCompanies(bPartial, true, ref sErr, ref lstPersonnelTypes, ref lstUsers);
                        break;
                    case modDataManagerEnums.LISTS.doors:
                        if (result)
                            result = UpdateGeneric("LanneDex.NextGen.Common.SecurityObjects.Door", "doors", new RaiseUpdated(RaiseDoorsUpdated), new RaiseRemoved(RaiseDoorsRemoved), bPartial, ref lstDoors, ref sErr, null, MapDoor, m_lDoorDisplayProperties);
                        break;
                    case modDataManagerEnums.LISTS.logs:
                        result = UpdateActivities(sender);
                        break;
                    case modDataManagerEnums.LISTS.attachments:
                        // When picture download is off, only an info line is logged and result
                        // stays true.
                        if (m_bDownloadPictures)
                            result = UpdateGeneric("Images", "pictures", new RaiseUpdated(RaisePicturesUpdated), new RaiseRemoved(RaisePicturesRemoved), bPartial, ref lstPictures, ref sErr, MapPictureToUser, null, m_lImageDisplayProperties);
                        else
                            RaiseLoggedEvent("Not pulling pictures, must change in data manager settings.", LOG_TYPE.INFO);
                        break;
                    case modDataManagerEnums.LISTS.occupancy:
                        // Occupancy and logs (above) are handed to their own update methods with
                        // the sender, not to UpdateGeneric.
                        result = UpdateOccupancy(sender);
                        break;
                    case modDataManagerEnums.LISTS.timezones:
                        if (result)
                            result = UpdateGeneric("Schedule", "timezones", new RaiseUpdated(RaiseTimezonesUpdated), new RaiseRemoved(RaiseTimezonesRemoved), bPartial, ref lstTimezones, ref sErr, MapTimezone, null, m_lTimezoneDisplayProperties);
                        break;
                    case modDataManagerEnums.LISTS.timezone_intervals:
                        if (result)
                            result = UpdateGeneric("Time Interval", "timezone_intervals", new RaiseUpdated(RaiseTimezoneIntervalsUpdated), new RaiseRemoved(RaiseTimezoneIntervalsRemoved), bPartial, ref lstTimezoneIntervals, ref sErr, MapTimeZoneInterval);
                        break;
                    // For an unsupported list, result keeps the true value from BeginSession, so
                    // the method returns true after logging the error.
                    default:
                        RaiseLoggedEvent("Custom Table Sync Not Supported for " + listName, LOG_TYPE.ERROR);
                        break;
                }
                // sErr here holds whatever text the failing pull left in it.
                if (!result)
                    RaiseLoggedEvent("Single Table Sync failure due to error: " + sErr, LOG_TYPE.ERROR);
            }
            catch (Exception ex)
            {
                // The exception text goes first and any earlier sErr text follows on a new line.
                // result is not changed here, so the return value is whatever the last completed
                // step set.
                sErr = "Single Table Sync failure due to error: " + modGeneral.GetExceptionText(ex, 25) + "\n" + sErr;
                RaiseLoggedEvent(sErr, LOG_TYPE.ERROR);
            }
            return result;
        }

        /// <summary>
        /// Runs the partial sync. It opens a session, pulls every table in dependency order and
        /// returns false on the first failure. Unlike the full sync, this path does not pull
        /// group-user links and does not call UpdateGroups.
        /// </summary>
        public override bool UpdatePartialTables(object sender)
        {
            RaiseLoggedEvent("Starting Partial Sync: " + DateTime.Now.ToLongTimeString(), LOG_TYPE.STATUS);
            string sErr = "";
            // Any error text is kept only in the local sErr and in the log; callers get just the
            // boolean.
            var result = BeginSession(ref sErr);
            if (!result)
            {
                RaiseLoggedEvent("Unable to connect to CCURE due to error: " + sErr, LOG_TYPE.ERROR);
                return result;
            }

            // Each pull gets its own fresh list. None of these lists is used again after the
            // method returns.
            var lstCredentials = new List<BaseData>();
            var lstClearances = new List<BaseData>();
            var lstPersonnelTypes = new List<BaseData>();
            var lstUsers = new List<string>();
            var lstGroupsReaders = new List<BaseData>();
            var lstGroupsZones = new List<BaseData>();
            var lstTimezones = new List<BaseData>();
            var lstTimezoneIntervals = new List<BaseData>();
            var lstDoors = new List<BaseData>();
            var lstReaders = new List<BaseData>();
            var lstZones = new List<BaseData>();
            var lstPictures = new List<BaseData>();

            try
            {
                // STEP 1 - Pull down any updates and create the list of cards
                result = UpdateCompanies(true, false, ref sErr, ref lstPersonnelTypes, ref lstUsers);
                // Companies are pulled first with bPartial true and singleSync false. If
                // m_bMapVisitor is set, this fills lstUsers with visitor company ids before the
                // user pull near the end.
                if (result)
                    result = UpdateGeneric("Clearance", "groups", new RaiseUpdated(RaiseGroupsUpdated), new RaiseRemoved(RaiseGroupsRemoved), false, ref lstClearances, ref sErr, MapGroup, null, m_lGroupDisplayProperties);
                if (result)
                    result = UpdateGeneric("Reader", "readers", new RaiseUpdated(RaiseReadersUpdated), new RaiseRemoved(RaiseReadersRemoved), false, ref lstReaders, ref sErr, MapReader, null, m_lReaderDisplayProperties);
                if (result)
                    result = UpdateGeneric("LanneDex.NextGen.Common.SecurityObjects.Area", "zones", new RaiseUpdated(RaiseZonesUpdated), new RaiseRemoved(RaiseZonesRemoved), false, ref lstZones, ref sErr, MapZone, null, m_lZoneDisplayProperties);
                if (result)
                    result = UpdateGeneric("LanneDex.NextGen.Common.SecurityObjects.Door", "doors", new RaiseUpdated(RaiseDoorsUpdated), new RaiseRemoved(RaiseDoorsRemoved), false, ref lstDoors, ref sErr, null, MapDoor, m_lDoorDisplayProperties);
                if (result)
                    result = UpdateGeneric("Schedule", "timezones", new RaiseUpdated(RaiseTimezonesUpdated), new RaiseRemoved(RaiseTimezonesRemoved), false, ref lstTimezones, ref sErr, MapTimezone, null, m_lTimezoneDisplayProperties);
                if (result)
                    result = UpdateGeneric("Time Interval", "timezone_intervals", new RaiseUpdated(RaiseTimezoneIntervalsUpdated), new RaiseRemoved(RaiseTimezoneIntervalsRemoved), false, ref lstTimezoneIntervals, ref sErr, MapTimeZoneInterval);
                // Reference tables and the clearance item links are pulled with bPartial false
                // even in this partial sync. Only users, pictures and badges are pulled with
                // bPartial true.
                if (result)
                    result = UpdateGeneric("Clearance Item", "groups_readers", new RaiseUpdated(RaiseGroupsReadersUpdated), new RaiseRemoved(RaiseGroupsReadersRemoved), false, ref lstGroupsReaders, ref sErr, null, MapGroupReader, m_lGroupItemsDisplayProperties);
                if (result)
                    result = UpdateGeneric("Clearance Item", "groups_zones", new RaiseUpdated(RaiseGroupsZonesUpdated), new RaiseRemoved(RaiseGroupsZonesRemoved), false, ref lstGroupsZones, ref sErr, null, MapGroupZone, m_lGroupItemsDisplayProperties);
                // lstUsers carries the visitor company ids collected by UpdateCompanies, or stays
                // empty if that collection did not run.
                if (result)
                    result = UpdateUsers(true, lstUsers, ref sErr);
                // The picture pull's return value is not stored. A picture failure therefore does
                // not stop the badge pull, although UpdateGeneric may still have written to sErr.
                if (result && m_bDownloadPictures)
                    UpdateGeneric("Images", "pictures", new RaiseUpdated(RaisePicturesUpdated), new RaiseRemoved(RaisePicturesRemoved), true, ref lstPictures, ref sErr, MapPictureToUser, null, m_lImageDisplayProperties);
                // Badges are pulled after users, so every credential is pulled after its owners
                // have been pulled.
                if (result)
                    result = UpdateGeneric("Credential", "badges", new RaiseUpdated(RaiseBadgesUpdated), new RaiseRemoved(RaiseBadgesRemoved), true, ref lstCredentials, ref sErr, null, MapBadge, m_lBadgeDisplayProperties);
                if (result)
                    RaiseLoggedEvent("Partial Sync Success", LOG_TYPE.STATUS);
                else
                    RaiseLoggedEvent("Partial Sync Failure: " + sErr, LOG_TYPE.ERROR);
            }
            catch (Exception ex)
            {
                sErr = "Partial Sync failure due to error: " + modGeneral.GetExceptionText(ex, 25) + "\n" + sErr;
                RaiseLoggedEvent(sErr, LOG_TYPE.ERROR);
            }
            return result;
        }

        /// <summary>
        /// Runs the full sync. Every pull uses bPartial false, and then the group links and
        /// clearance user profiles are rebuilt. Returns false on the first failing step; errors
        /// reach only the log.
        /// </summary>
        public override bool UpdateTables(object sender)
        {
            RaiseLoggedEvent("Starting Full Sync: " + DateTime.Now.ToLongTimeString(), LOG_TYPE.STATUS);
            string sErr = "";
            // If the session cannot be opened, the method returns false before any pull and logs
            // the error.
            var result = BeginSession(ref sErr);
            if (!result)
            {
                RaiseLoggedEvent("Unable to connect to CCURE due to error: " + sErr, LOG_TYPE.ERROR);
                return result;
            }

            var lstCredentials = new List<BaseData>();
            var lstClearances = new List<BaseData>();
            var lstPersonnelTypes = new List<BaseData>();
            var lstUsers = new List<string>();
            var lstGroupsUsers = new List<BaseData>();
            var lstGroupsReaders = new List<BaseData>();
            var lstGroupsZones = new List<BaseData>();
            var lstTimezones = new List<BaseData>();
            var lstTimezoneIntervals = new List<BaseData>();
            var lstDoors = new List<BaseData>();
            var lstReaders = new List<BaseData>();
            var lstZones = new List<BaseData>();
            var lstPictures = new List<BaseData>();

            try
            {
                // STEP 1 - Pull down any updates and create the list of cards
                if (result)
                    result = UpdateGeneric("Clearance", "groups", new RaiseUpdated(RaiseGroupsUpdated), new RaiseRemoved(RaiseGroupsRemoved), false, ref lstClearances, ref sErr, MapGroup, null, m_lGroupDisplayProperties);
                // Each of these reference table pulls runs only if every earlier pull succeeded.
                if (result)
                    result = UpdateGeneric("Reader", "readers", new RaiseUpdated(RaiseReadersUpdated), new RaiseRemoved(RaiseReadersRemoved), false, ref lstReaders, ref sErr, MapReader, null, m_lReaderDisplayProperties);
                if (result)
                    result = UpdateGeneric("LanneDex.NextGen.Common.SecurityObjects.Area", "zones", new RaiseUpdated(RaiseZonesUpdated), new RaiseRemoved(RaiseZonesRemoved), false, ref lstZones, ref sErr, MapZone, null, m_lZoneDisplayProperties);
                if (result)
                    result = UpdateGeneric("LanneDex.NextGen.Common.SecurityObjects.Door", "doors", new RaiseUpdated(RaiseDoorsUpdated), new RaiseRemoved(RaiseDoorsRemoved), false, ref lstDoors, ref sErr, null, MapDoor, m_lDoorDisplayProperties);
                if (result)
                    result = UpdateGeneric("Schedule", "timezones", new RaiseUpdated(RaiseTimezonesUpdated), new RaiseRemoved(RaiseTimezonesRemoved), false, ref lstTimezones, ref sErr, MapTimezone, null, m_lTimezoneDisplayProperties);
                if (result)
                    result = UpdateGeneric("Time Interval", "timezone_intervals", new RaiseUpdated(RaiseTimezoneIntervalsUpdated), new RaiseRemoved(RaiseTimezoneIntervalsRemoved), false, ref lstTimezoneIntervals, ref sErr, MapTimeZoneInterval);
                // This line runs only when every earlier table pull succeeded, and its result
                // decides whether the user pull runs.
                if (result)
                    result = UpdateCompanies(false, false, ref sErr, ref lstPersonnelTypes, ref lstUsers);


                // bPartial false is passed here, and lstUsers holds the visitor company ids
                // gathered by UpdateCompanies just above.
                if (result)
                    result = UpdateUsers(false, lstUsers, ref sErr);
                // Unlike the partial sync, the picture result is stored here, so a picture failure
                // stops the badge pull and the steps after it.
                if (result && m_bDownloadPictures)
                    result = UpdateGeneric("Images", "pictures", new RaiseUpdated(RaisePicturesUpdated), new RaiseRemoved(RaisePicturesRemoved), false, ref lstPictures, ref sErr, MapPictureToUser, null, m_lImageDisplayProperties);
                // Credentials are pulled last among the object tables, after the users they belong
                // to.
                if (result)
                    result = UpdateGeneric("Credential", "badges", new RaiseUpdated(RaiseBadgesUpdated), new RaiseRemoved(RaiseBadgesRemoved), false, ref lstCredentials, ref sErr, null, MapBadge, m_lBadgeDisplayProperties);

                // STEP 2 - Update database

                if (result)
                    result = UpdateGroups(false, ref lstGroupsReaders, ref lstGroupsUsers, ref lstGroupsZones, ref sErr, lstClearances);
                // UpdateClearanceUserProfiles runs only after UpdateGroups has succeeded.
                // UpdateGroups gets lstClearances, which the first pull filled, along with the
                // three link lists, which no earlier step in this method filled.
                if (result)
                    result = UpdateClearanceUserProfiles(ref sErr);

                // Success is logged only when every step in the chain returned true.
                if (result)
                    RaiseLoggedEvent("Full Sync Success", LOG_TYPE.STATUS);
                else
                    RaiseLoggedEvent("Full Sync Failure: " + sErr, LOG_TYPE.ERROR);
            }
            catch (Exception ex)
            {
                // The exception text is placed before any earlier sErr text. result keeps the
                // value of the last step that finished before the exception.
                sErr = "Full Sync failure due to error: " + modGeneral.GetExceptionText(ex, 25) + "\n" + sErr;
                RaiseLoggedEvent(sErr, LOG_TYPE.ERROR);
            }
            return result;
        }

        /// <summary>
        /// Pulls "Personnel Type" records into the companies table when m_bPersonnelTypeForCompany
        /// is set. When visitor mapping is on, it also adds visitor company ids to
        /// lstVisitorCompanies. The callers pass their lstPersonnelTypes and lstUsers as
        /// lstCompanies and lstVisitorCompanies.
        /// </summary>
        bool UpdateCompanies(bool bPartial, bool singleSync, ref string sErr, ref List<BaseData> lstCompanies, ref List<string> lstVisitorCompanies)
        {
            // result starts as true, so turning off company pulling counts as success and does not
            // stop the caller's chain.
            bool result = true;
            // When m_bPersonnelTypeForCompany is false, nothing is pulled and lstVisitorCompanies
            // is left unchanged.
            if (m_bPersonnelTypeForCompany)
            {
                result = UpdateGeneric("Personnel Type", "companies", new RaiseUpdated(RaiseCompaniesUpdated), new RaiseRemoved(RaiseCompaniesRemoved), bPartial, ref lstCompanies, ref sErr, MapCompany, null, m_lCompanyDisplayProperties);
                // Visitor ids are collected only in full and partial syncs, because singleSync is
                // true only in the single-table companies case. The query runs even if the pull
                // above returned false.
                if (m_bMapVisitor && !singleSync)
                {
                    // This reads from the local companies table, not from CCURE. It picks rows
                    // with external_data equal to 'True' that have not been soft-deleted, so these
                    // are the companies marked as visitors.
                    var ptList = g_dbConn.GetDataRowsBySQL("SELECT external_id FROM companies WHERE external_data = 'True' AND deleted_at is NULL", null, null, ref sErr);
                    // Each external_id has its data manager prefix removed by RemoveDMPrefix
                    // before it is added. The caller then passes these bare ids to UpdateUsers.
                    foreach (DataRow row in ptList)
                        lstVisitorCompanies.Add(RemoveDMPrefix(row["external_id"].ToString()));
                }
            }
            else if (singleSync)
            {
                // This notice is logged only when a single-table companies sync is asked for while
                // company pulling is off. Full and partial syncs skip it without a message.
                RaiseLoggedEvent("Companies currently not being pulled. Change in data manager settings.", LOG_TYPE.INFO);
            }
            // This is the pull's result when companies are pulled, or true when they are not.
            return result;
        }
    }
}
