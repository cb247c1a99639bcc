using DataManagerBase;
using RestSharp;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using System.Net;
using Ralvaria.DatabaseSync;
using Ralvaria.Models;
using Ralvaria.Utilities;
using Ralvaria.Utilities.Logging;
using static DataManagerBase.modDataManagerEnums;

namespace CCURE9000RESTDataManager
{
    /// <summary>
    /// The CCURE 9000 REST session and the generic pull of one object type: objects are read page
    /// by page (GET api/objects), mapped to the local models and raised to the server, which saves
    /// them. Settings: server_ip (host[:port] or URL), login, password (protected with
    /// enable_data_protect), page_size, split_sync, personnel_type_for_company, map_visitor,
    /// download_pictures and the &lt;table&gt;_last_modified marks of partial pulls.
    /// </summary>
    public partial class CCURE9000RESTDataManager
    {
        /// <summary>Maps one CCURE object to a local record; null skips it.</summary>
        public delegate BaseData MapObject(IDictionary<string, object> o);
        /// <summary>Maps one CCURE object whose record refers to other local records, looked up on conn.</summary>
        public delegate BaseData MapObjectWithLookup(IDictionary<string, object> o, DbConnection conn, DbTransaction trans);

        string m_sServer = "";
        string m_sLogin = "";
        string m_sPassword = "";
        string m_sSessionID;
        int m_iPageSize = 100;
        bool m_bSplitSync;
        bool m_bPersonnelTypeForCompany;
        bool m_bMapVisitor;
        /// <summary>The start of the last successful pull of each table, by "&lt;table&gt;_last_modified".</summary>
        readonly Dictionary<string, DateTime> m_dlastModifiedTimes = new Dictionary<string, DateTime>();

        // The properties each query asks for: what the mappers read.
        readonly List<string> m_lGroupDisplayProperties = new List<string> { "ObjectID", "Name" };
        readonly List<string> m_lReaderDisplayProperties = new List<string> { "ObjectID", "Name" };
        readonly List<string> m_lZoneDisplayProperties = new List<string> { "ObjectID", "Name", "Description" };
        readonly List<string> m_lDoorDisplayProperties = new List<string> { "ObjectID", "Name", "AreaOutsideID", "AreaInsideID" };
        readonly List<string> m_lTimezoneDisplayProperties = new List<string> { "ObjectID", "Name", "Description" };
        readonly List<string> m_lCompanyDisplayProperties = new List<string> { "ObjectID", "Name", "IsVisitor" };
        readonly List<string> m_lBadgeDisplayProperties = new List<string> { "ObjectID", "PersonnelID", "CardNumber" };
        readonly List<string> m_lImageDisplayProperties = new List<string> { "ObjectID", "PersonnelID", "Image" };
        readonly List<string> m_lGroupUserDisplayProperties = new List<string> { "ObjectID", "ClearanceID", "PersonnelID" };
        readonly List<string> m_lGroupItemsDisplayProperties = new List<string> { "ObjectID", "ClearanceID", "ItemType", "ItemID", "ScheduleID" };

        public override DATAMANAGER_TYPE GetDataManagerType() => DATAMANAGER_TYPE.CCURE_9000;

        public override void SetSettings(Hashtable ht, cDb dbConn)
        {
            base.SetSettings(ht, dbConn);
            if (ht.ContainsKey("server_ip")) m_sServer = modGeneral.NullToString(ht["server_ip"]);
            if (ht.ContainsKey("login")) m_sLogin = modGeneral.NullToString(ht["login"]);
            if (ht.ContainsKey("password"))
                m_sPassword = LoadPasswordField(modGeneral.NullToBoolean(ht["enable_data_protect"]), modGeneral.NullToString(ht["password"]), this);
            if (ht.ContainsKey("page_size")) m_iPageSize = Math.Max(1, modGeneral.NullToInteger(ht["page_size"], m_iPageSize));
            if (ht.ContainsKey("split_sync")) m_bSplitSync = modGeneral.NullToBoolean(ht["split_sync"]);
            if (ht.ContainsKey("personnel_type_for_company")) m_bPersonnelTypeForCompany = modGeneral.NullToBoolean(ht["personnel_type_for_company"]);
            if (ht.ContainsKey("map_visitor")) m_bMapVisitor = modGeneral.NullToBoolean(ht["map_visitor"]);
            foreach (DictionaryEntry e in ht)
                if (e.Key.ToString().EndsWith("_last_modified") && e.Value is DateTime dt)
                    m_dlastModifiedTimes[e.Key.ToString()] = dt;
            m_sSessionID = null;
        }

        public override bool GetStatus(ref string sErr) => BeginSession(ref sErr);

        RestClient NewClient()
        {
            string sUrl = m_sServer.StartsWith("http", StringComparison.OrdinalIgnoreCase) ? m_sServer : "http://" + m_sServer;
            return new RestClient(sUrl.TrimEnd('/') + "/");
        }

        /// <summary>Logs on (POST api/session) and keeps the session id that every query carries.</summary>
        bool BeginSession(ref string sErr)
        {
            if (string.IsNullOrEmpty(m_sServer))
            {
                sErr = "No CCURE server set.";
                return false;
            }
            var request = new RestRequest("api/session", Method.POST);
            request.AddJsonBody(new Dictionary<string, object> { { "UserName", m_sLogin }, { "Password", m_sPassword } });
            IRestResponse response = NewClient().Execute(request);
            if (response.StatusCode != HttpStatusCode.OK)
            {
                sErr = response.ErrorMessage ?? ("CCURE refused the session: " + (int)response.StatusCode + " " + response.Content);
                m_sSessionID = null;
                return false;
            }
            m_sSessionID = modGeneral.NullToString(((IDictionary<string, object>)SimpleJson.DeserializeObject(response.Content))["SessionID"]);
            return m_sSessionID != "";
        }

        /// <summary>One page of objects of a type; null on failure (sErr set).</summary>
        List<IDictionary<string, object>> QueryObjects(string typeName, int page, List<string> displayProps, DateTime? modifiedSince, string clearanceId, ref string sErr)
        {
            var request = new RestRequest("api/objects", Method.GET);
            request.AddHeader("Session-ID", m_sSessionID ?? "");
            request.AddQueryParameter("type", typeName);
            request.AddQueryParameter("page", page.ToString());
            request.AddQueryParameter("page_size", m_iPageSize.ToString());
            if (displayProps != null) request.AddQueryParameter("properties", string.Join(",", displayProps));
            if (modifiedSince.HasValue) request.AddQueryParameter("modified_since", modifiedSince.Value.ToString("o"));
            if (clearanceId != null) request.AddQueryParameter("clearance_id", clearanceId);
            IRestResponse response = NewClient().Execute(request);
            if (response.StatusCode != HttpStatusCode.OK)
            {
                sErr = response.ErrorMessage ?? ("CCURE query of " + typeName + " failed: " + (int)response.StatusCode + " " + response.Content);
                return null;
            }
            return ((IList<object>)SimpleJson.DeserializeObject(response.Content)).Cast<IDictionary<string, object>>().ToList();
        }

        /// <summary>
        /// Pulls one object type page by page, maps each object (map1, or map2 with lookups), raises
        /// each page as updated and adds the records to lstRecords. A partial pull asks only for the
        /// objects changed since the table's last pull. A full pull of the whole type (no clearance
        /// filter) raises the table's records it no longer holds as removed. A pull of the whole type
        /// moves the table's last-modified mark to the time it started.
        /// </summary>
        bool UpdateGeneric(string typeName, string table, RaiseUpdated raiseUpdated, RaiseRemoved raiseRemoved, bool bPartial, ref List<BaseData> lstRecords, ref string sErr,
                           MapObject map1, MapObjectWithLookup map2 = null, List<string> displayProps = null, string clearanceId = null)
        {
            DateTime start = DateTime.Now;
            string key = table + "_last_modified";
            DateTime? since = null;
            if (bPartial && m_dlastModifiedTimes.TryGetValue(key, out DateTime last)) since = last;
            var lstPulled = new List<BaseData>();
            using (DbConnection conn = g_dbConn.CreateDbConnection())
            {
                conn.Open();
                for (int page = 1; ; page++)
                {
                    var objects = QueryObjects(typeName, page, displayProps, since, clearanceId, ref sErr);
                    if (objects == null) return false;
                    var lstPage = new List<BaseData>();
                    foreach (var o in objects)
                    {
                        BaseData d = map1 != null ? map1(o) : map2(o, conn, null);
                        if (d != null) lstPage.Add(d);
                    }
                    if (lstPage.Count > 0) raiseUpdated(lstPage);
                    lstPulled.AddRange(lstPage);
                    if (objects.Count < m_iPageSize) break;
                }
                if (!bPartial && clearanceId == null)
                {
                    var lstDeleted = GetDeletedRecords(table, lstPulled, true, conn);
                    if (lstDeleted.Count > 0) raiseRemoved(lstDeleted);
                }
            }
            lstRecords.AddRange(lstPulled);
            RaiseLoggedEvent("Pulled " + lstPulled.Count + " " + table + " from " + typeName, LOG_TYPE.DEBUG);
            if (clearanceId == null)
            {
                m_dlastModifiedTimes[key] = start;
                m_htSettings[key] = start;
                RaiseTableStateChangedFromDataManager(key, start);
            }
            return true;
        }

        /// <summary>Personnel into users; a personnel whose type is a visitor company (lstVisitorCompanies) is a visitor.</summary>
        bool UpdateUsers(bool bPartial, List<string> lstVisitorCompanies, ref string sErr)
        {
            var lstUsers = new List<BaseData>();
            return UpdateGeneric("Personnel", "users", l => RaiseUsersUpdated(l), RaiseUsersRemoved, bPartial, ref lstUsers, ref sErr,
                                 o => MapUser(o, lstVisitorCompanies));
        }

        /// <summary>
        /// Clearance membership (pairs) and clearance items (readers and areas) of a full sync: per
        /// clearance with split sync, else in one pull each; what is gone is raised once over all of them.
        /// </summary>
        bool UpdateGroups(bool bPartial, ref List<BaseData> lstGroupsReaders, ref List<BaseData> lstGroupsUsers, ref List<BaseData> lstGroupsZones, ref string sErr, List<BaseData> lstClearances)
        {
            var lstFilters = m_bSplitSync ? lstClearances.Select(c => RemoveDMPrefix(c.external_id)).ToList() : new List<string> { null };
            bool result = true;
            foreach (string clearanceId in lstFilters)
            {
                if (result) result = UpdateGeneric("Personnel Clearance Pair Not Expiring", "groups_users", RaiseGroupsUsersUpdated, RaiseGroupsUsersRemoved, bPartial, ref lstGroupsUsers, ref sErr, null, MapGroupUser, m_lGroupUserDisplayProperties, clearanceId);
                if (result) result = UpdateGeneric("Clearance Item", "groups_readers", RaiseGroupsReadersUpdated, RaiseGroupsReadersRemoved, bPartial, ref lstGroupsReaders, ref sErr, null, MapGroupReader, m_lGroupItemsDisplayProperties, clearanceId);
                if (result) result = UpdateGeneric("Clearance Item", "groups_zones", RaiseGroupsZonesUpdated, RaiseGroupsZonesRemoved, bPartial, ref lstGroupsZones, ref sErr, null, MapGroupZone, m_lGroupItemsDisplayProperties, clearanceId);
            }
            if (result && m_bSplitSync && !bPartial)
            {
                RaiseGroupsUsersRemoved(GetDeletedRecords("groups_users", lstGroupsUsers, true, null));
                RaiseGroupsReadersRemoved(GetDeletedRecords("groups_readers", lstGroupsReaders, true, null));
                RaiseGroupsZonesRemoved(GetDeletedRecords("groups_zones", lstGroupsZones, true, null));
            }
            return result;
        }

        /// <summary>Gives this data manager's users the user profile named like their first clearance, where one exists.</summary>
        bool UpdateClearanceUserProfiles(ref string sErr)
        {
            const string sSQL = "UPDATE users SET user_profile_id = (SELECT up.id FROM groups_users gu JOIN groups g ON g.id = gu.group_id JOIN user_profiles up ON up.name = g.name " +
                "WHERE gu.user_id = users.id AND gu.deleted_at IS NULL AND g.deleted_at IS NULL AND up.deleted_at IS NULL ORDER BY gu.id LIMIT 1) " +
                "WHERE external_id LIKE @prefix AND EXISTS (SELECT 1 FROM groups_users gu JOIN groups g ON g.id = gu.group_id JOIN user_profiles up ON up.name = g.name " +
                "WHERE gu.user_id = users.id AND gu.deleted_at IS NULL AND g.deleted_at IS NULL AND up.deleted_at IS NULL)";
            string sLocalErr = "";
            using (DbConnection conn = g_dbConn.CreateDbConnection())
            {
                conn.Open();
                var lstParams = new List<DbParameter> { modDatabase.NewDbParameter("@prefix", DbType.String, GetExternalIDPrefix() + "%") };
                if (modDatabase.ExecuteNonQuery(sSQL, lstParams, ref sLocalErr, conn) < 0)
                {
                    sErr = sLocalErr;
                    return false;
                }
            }
            return true;
        }

        #region Mappers
        string Text(IDictionary<string, object> o, string name) => o.TryGetValue(name, out object v) ? modGeneral.NullToString(v) : "";
        string ExternalID(IDictionary<string, object> o, string name = "ObjectID") => GetExternalIDPrefix() + Text(o, name);

        /// <summary>The local id of the record of a CCURE object id in table; -1 when there is none.</summary>
        int LookupID(string table, string ccureId, DbConnection conn, DbTransaction trans)
        {
            if (ccureId == "") return -1;
            if (conn != null) return modDatabase.GetIDFromField(GetExternalIDPrefix() + ccureId, table, "external_id", -1, true, conn, trans);
            using (DbConnection c = g_dbConn.CreateDbConnection())
            {
                c.Open();
                return modDatabase.GetIDFromField(GetExternalIDPrefix() + ccureId, table, "external_id", -1, true, c, null);
            }
        }

        BaseData MapGroup(IDictionary<string, object> o) => new GroupData { external_id = ExternalID(o), name = Text(o, "Name") };
        BaseData MapReader(IDictionary<string, object> o) => new ReaderData { external_id = ExternalID(o), name = Text(o, "Name") };
        BaseData MapZone(IDictionary<string, object> o) => new ZoneData { external_id = ExternalID(o), name = Text(o, "Name"), description = Text(o, "Description") };
        BaseData MapTimezone(IDictionary<string, object> o) => new TimezoneData { external_id = ExternalID(o), name = Text(o, "Name"), description = Text(o, "Description") };
        /// <summary>A personnel type as a company; external_data "True" marks a visitor type.</summary>
        BaseData MapCompany(IDictionary<string, object> o) => new CompanyData { external_id = ExternalID(o), name = Text(o, "Name"), external_data = modGeneral.NullToBoolean(Text(o, "IsVisitor")).ToString() };

        BaseData MapDoor(IDictionary<string, object> o, DbConnection conn, DbTransaction trans) => new DoorData
        {
            external_id = ExternalID(o),
            name = Text(o, "Name"),
            zone_1_id = LookupID("zones", Text(o, "AreaOutsideID"), conn, trans),
            zone_2_id = LookupID("zones", Text(o, "AreaInsideID"), conn, trans)
        };

        /// <summary>A credential as a badge of its personnel; null while the personnel is not stored.</summary>
        BaseData MapBadge(IDictionary<string, object> o, DbConnection conn, DbTransaction trans)
        {
            int userId = LookupID("users", Text(o, "PersonnelID"), conn, trans);
            return userId == -1 ? null : new BadgeData { external_id = ExternalID(o), badge_no = Text(o, "CardNumber"), user_id = userId };
        }

        BaseData MapUser(IDictionary<string, object> o, List<string> lstVisitorCompanies)
        {
            string personnelType = Text(o, "PersonnelTypeID");
            return new UserData
            {
                external_id = ExternalID(o),
                first_name = Text(o, "FirstName"),
                last_name = Text(o, "LastName"),
                active = !modGeneral.NullToBoolean(Text(o, "Disabled")),
                company_id = m_bPersonnelTypeForCompany ? LookupID("companies", personnelType, null, null) : -1,
                is_visitor = lstVisitorCompanies.Contains(personnelType)
            };
        }

        /// <summary>A clearance/personnel pair; null while either is not stored.</summary>
        BaseData MapGroupUser(IDictionary<string, object> o, DbConnection conn, DbTransaction trans)
        {
            int groupId = LookupID("groups", Text(o, "ClearanceID"), conn, trans);
            int userId = LookupID("users", Text(o, "PersonnelID"), conn, trans);
            return groupId == -1 || userId == -1 ? null : new GroupUserData { external_id = ExternalID(o), group_id = groupId, user_id = userId };
        }

        /// <summary>A clearance item of type Reader.</summary>
        BaseData MapGroupReader(IDictionary<string, object> o, DbConnection conn, DbTransaction trans)
        {
            if (Text(o, "ItemType") != "Reader") return null;
            int groupId = LookupID("groups", Text(o, "ClearanceID"), conn, trans);
            int readerId = LookupID("readers", Text(o, "ItemID"), conn, trans);
            return groupId == -1 || readerId == -1 ? null : new GroupReaderData { external_id = ExternalID(o), group_id = groupId, reader_id = readerId, timezone_id = LookupID("timezones", Text(o, "ScheduleID"), conn, trans) };
        }

        /// <summary>A clearance item of type Area.</summary>
        BaseData MapGroupZone(IDictionary<string, object> o, DbConnection conn, DbTransaction trans)
        {
            if (Text(o, "ItemType") != "Area") return null;
            int groupId = LookupID("groups", Text(o, "ClearanceID"), conn, trans);
            int zoneId = LookupID("zones", Text(o, "ItemID"), conn, trans);
            return groupId == -1 || zoneId == -1 ? null : new GroupZoneData { external_id = ExternalID(o), group_id = groupId, zone_id = zoneId, timezone_id = LookupID("timezones", Text(o, "ScheduleID"), conn, trans) };
        }

        /// <summary>A time interval of a schedule: StartTime/EndTime "HH:mm", Days the English day names it covers.</summary>
        BaseData MapTimeZoneInterval(IDictionary<string, object> o)
        {
            string days = Text(o, "Days").ToLowerInvariant();
            DateTime.TryParse(Text(o, "StartTime"), out DateTime startTime);
            DateTime.TryParse(Text(o, "EndTime"), out DateTime endTime);
            return new TimezoneIntervalData
            {
                external_id = ExternalID(o),
                timezone_id = LookupID("timezones", Text(o, "ScheduleID"), null, null),
                start_time = startTime,
                end_time = endTime,
                monday = days.Contains("monday"), tuesday = days.Contains("tuesday"), wednesday = days.Contains("wednesday"), thursday = days.Contains("thursday"),
                friday = days.Contains("friday"), saturday = days.Contains("saturday"), sunday = days.Contains("sunday")
            };
        }

        /// <summary>A personnel's image (Base64) as the picture of its user; null while the user is not stored.</summary>
        BaseData MapPictureToUser(IDictionary<string, object> o)
        {
            int userId = LookupID("users", Text(o, "PersonnelID"), null, null);
            return userId == -1 ? null : new PictureData { external_id = ExternalID(o), user_id = userId, picture = Convert.FromBase64String(Text(o, "Image")), file_type = "jpg" };
        }
        #endregion
    }
}
