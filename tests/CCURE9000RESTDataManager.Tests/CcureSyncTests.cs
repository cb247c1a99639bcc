using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Web.Script.Serialization;
using CCURE9000REST;
using DataManagerBase;
using Ralvaria.DatabaseSync;
using Ralvaria.Models;
using Ralvaria.Utilities;
using XPressEntryServicesHost;
using Xunit;
using static DataManagerBase.modDataManagerEnums;

/// <summary>The CCURE 9000 plug-in, loaded by the services' data-manager host from its folder, on the CCURE REST stand-in and a SQLite database.</summary>
public class CcureSyncTests : IDisposable
{
    /// <summary>
    /// Settings logs in as "xpe" with "secret" by default, so these credentials open a session; the
    /// refused-session test passes "wrong" instead.
    /// </summary>
    readonly CcureRestServer m_ccure = new CcureRestServer("xpe", "secret");

    public CcureSyncTests()
    {
        // xUnit builds a new class instance for each test, so every test gets its own database
        // file named by a new Guid and starts with empty tables.
        modDatabase.g_sConn = "Data Source=" + Path.Combine(Path.GetTempPath(), "xpe_" + Guid.NewGuid().ToString("N") + ".db3");
        modDatabase.g_iConnType = modDatabase.DB_TYPES.SQLITE;
        // Start later writes g_Settings.DataManagerSettingsList, so the table creation or host
        // construction that follows must set g_Settings again, or Start fails with a null
        // reference.
        modXpressEntry.g_Settings = null;
        string sErr = "";
        // On failure, sErr carries the reason and becomes the assertion message.
        Assert.True(XPressEntryDatabaseTool.modDatabaseXPE.CreateDatabaseTables(ref sErr, null, false), sErr);
        // The host object is not kept; the tests only need it to have been built before the static
        // modDataManagerHost calls.
        new cXPEServiceHost(modDatabase.g_sConn, modDatabase.DB_TYPES.SQLITE);
        m_ccure.Start();
        // P1 and P3 share personnel type PT1 and P2 has PT2, which the company test later names
        // "Employees" and "Guests".
        Put("Clearance", "ObjectID", "C1", "Name", "Staff Doors");
        Put("Clearance", "ObjectID", "C2", "Name", "Lab Doors");
        Put("Personnel", "ObjectID", "P1", "FirstName", "Pat", "LastName", "Lee", "PersonnelTypeID", "PT1");
        Put("Personnel", "ObjectID", "P2", "FirstName", "Kim", "LastName", "Wu", "PersonnelTypeID", "PT2");
        Put("Personnel", "ObjectID", "P3", "FirstName", "Ana", "LastName", "Ruiz", "PersonnelTypeID", "PT1");
    }

    public void Dispose()
    {
        modDataManagerHost.StopDataManagers();
        m_ccure.Dispose();
    }

    /// <summary>
    /// Arguments come in name/value pairs: even indexes are field names and the next index is the
    /// value. For example, Put("Clearance", "ObjectID", "C1", "Name", "Staff Doors") sends
    /// {"ObjectID":"C1","Name":"Staff Doors"} by PUT to /api/objects?type=Clearance. An odd count
    /// throws when it reads past the end.
    /// </summary>
    void Put(string type, params object[] fieldsAndValues)
    {
        var o = new Dictionary<string, object>();
        for (int i = 0; i < fieldsAndValues.Length; i += 2) o[(string)fieldsAndValues[i]] = fieldsAndValues[i + 1];
        using (var wc = new WebClient())
            wc.UploadString("http://" + m_ccure.Address + "/api/objects?type=" + Uri.EscapeDataString(type), "PUT", new JavaScriptSerializer().Serialize(o));
    }

    void Delete(string type, string id)
    {
        using (var wc = new WebClient())
            wc.UploadString("http://" + m_ccure.Address + "/api/objects?type=" + Uri.EscapeDataString(type) + "&id=" + id, "DELETE", "");
    }

    /// <summary>
    /// page_size 2 is smaller than the three seeded personnel. Extra name/value pairs add keys or
    /// overwrite them, e.g. ("split_sync", true). Each call gets a new dm_guid.
    /// </summary>
    Hashtable Settings(string password = "secret", params object[] extra)
    {
        var ht = new Hashtable { { "data_manager_type", (int)DATAMANAGER_TYPE.CCURE_9000 }, { "dm_guid", Guid.NewGuid() }, { "enable_data_manager", true },
                                 { "server_ip", m_ccure.Address }, { "login", "xpe" }, { "password", password }, { "page_size", 2 } };
        for (int i = 0; i < extra.Length; i += 2) ht[extra[i]] = extra[i + 1];
        return ht;
    }

    /// <summary>Starts the host's data managers on these settings.</summary>
    void Start(Hashtable ht)
    {
        // The list is replaced, so only this one data manager runs.
        modXpressEntry.g_Settings.DataManagerSettingsList = new List<Hashtable> { ht };
        modDataManagerHost.StartDataManagers();
    }

    /// <summary>
    /// Returns the first column of the first row. The groups_users test expects null when no row
    /// matches.
    /// </summary>
    static object Scalar(string sql)
    {
        string sErr = "";
        return modDatabase.ExecuteScalarQuery(sql, "", null, null, ref sErr);
    }

    [Fact]
    public void PartialSync_TakesTheChangedPersonnelOnly_AndLeavesRemovalsToTheFullSync()
    {
        Start(Settings());
        modDataManagerHost.DataManagerSync(Guid.Empty, modXPEModelDataTypes.SyncType.Full);
        string sErr = "";
        modDatabase.ExecuteNonQuery("UPDATE users SET last_name = 'Local' WHERE external_id = 'CCURE_9000_P3'", ref sErr);
        Put("Personnel", "ObjectID", "P1", "FirstName", "Pat", "LastName", "Lee-Smith", "PersonnelTypeID", "PT1");
        Delete("Personnel", "P2");

        modDataManagerHost.DataManagerSync(Guid.Empty, modXPEModelDataTypes.SyncType.Partial);
        Assert.Equal("Lee-Smith", Scalar("SELECT last_name FROM users WHERE external_id = 'CCURE_9000_P1'"));
        Assert.Equal("Local", Scalar("SELECT last_name FROM users WHERE external_id = 'CCURE_9000_P3'"));
        const string deleted = "SELECT COUNT(*) FROM users WHERE deleted_at IS NOT NULL AND external_id = 'CCURE_9000_P2'";
        Assert.Equal(0L, Convert.ToInt64(Scalar(deleted)));

        modDataManagerHost.DataManagerSync(Guid.Empty, modXPEModelDataTypes.SyncType.Full);
        Assert.Equal(1L, Convert.ToInt64(Scalar(deleted)));
        Assert.Equal("Ruiz", Scalar("SELECT last_name FROM users WHERE external_id = 'CCURE_9000_P3'"));
    }

    [Fact]
    public void SingleTableSync_SplitPerClearance_KeepsEveryClearancesPairs_AndRemovesOnlyTheGoneOne()
    {
        Put("Personnel Clearance Pair Not Expiring", "ObjectID", "G1", "ClearanceID", "C1", "PersonnelID", "P1");
        Put("Personnel Clearance Pair Not Expiring", "ObjectID", "G2", "ClearanceID", "C2", "PersonnelID", "P2");
        Put("Personnel Clearance Pair Not Expiring", "ObjectID", "G3", "ClearanceID", "C2", "PersonnelID", "P3");
        var dm = (cBaseDataManager)Activator.CreateInstance(modDataManagerHost.LoadDataManagerPlugins()[DATAMANAGER_TYPE.CCURE_9000]);
        dm.RecordsUpdated += (sender, table, lst) => modDataManagerHost.SaveRecords(table, lst, false);
        dm.RecordsRemoved += (sender, table, lst) => modDataManagerHost.RemoveRecords(table, lst);
        dm.SetSettings(Settings("secret", "split_sync", true), new cDb(modDatabase.g_sConn, cDb.GetDbConnNameType(modDatabase.g_iConnType)));
        string sErr = "";
        object oPrevious = null;
        Assert.True(dm.UpdateSingleTable(null, LISTS.users, false, ref sErr, ref oPrevious), sErr);
        Assert.True(dm.UpdateSingleTable(null, LISTS.groups_users, false, ref sErr, ref oPrevious), sErr);
        const string pairs = "SELECT g.name || ':' || u.first_name FROM groups_users gu JOIN groups g ON g.id = gu.group_id JOIN users u ON u.id = gu.user_id WHERE gu.deleted_at IS NULL AND gu.external_id = ";
        Assert.Equal("Staff Doors:Pat", Scalar(pairs + "'CCURE_9000_G1'"));
        Assert.Equal("Lab Doors:Kim", Scalar(pairs + "'CCURE_9000_G2'"));

        // With the split per clearance, C2 keeps G3 after G2 goes, so only G2 is removed and both
        // other pairs stay.
        Delete("Personnel Clearance Pair Not Expiring", "G2");
        Assert.True(dm.UpdateSingleTable(null, LISTS.groups_users, false, ref sErr, ref oPrevious), sErr);
        Assert.Null(Scalar(pairs + "'CCURE_9000_G2'"));
        Assert.Equal("Staff Doors:Pat", Scalar(pairs + "'CCURE_9000_G1'"));
        Assert.Equal("Lab Doors:Ana", Scalar(pairs + "'CCURE_9000_G3'"));

        // A partial pull brings only changed pairs, so the unchanged ones stay.
        Assert.True(dm.UpdateSingleTable(null, LISTS.groups_users, true, ref sErr, ref oPrevious), sErr);
        Assert.Equal("Staff Doors:Pat", Scalar(pairs + "'CCURE_9000_G1'"));
    }

    [Fact]
    public void FullSync_WithPersonnelTypesForCompanies_GivesUsersTheirCompany_AndMarksVisitors()
    {
        // The password is stored protected, as the settings dialogs save it with enable_data_protect.
        string protectedPassword = cBaseDataManager.SavePasswordField(true, "secret", null);
        Assert.NotEqual("secret", protectedPassword);
        Put("Personnel Type", "ObjectID", "PT1", "Name", "Employees", "IsVisitor", false);
        Put("Personnel Type", "ObjectID", "PT2", "Name", "Guests", "IsVisitor", true);
        // PT2 is a visitor type and PT1 is not. With personnel_type_for_company and map_visitor
        // set, P1 should get company "Employees" with is_visitor 0, and P2 "Guests" with
        // is_visitor 1, which reads as "Guests:1".
        Start(Settings(protectedPassword, "enable_data_protect", true, "personnel_type_for_company", true, "map_visitor", true));
        modDataManagerHost.DataManagerSync(Guid.Empty, modXPEModelDataTypes.SyncType.Full);
        Assert.Equal("Employees", Scalar("SELECT c.name FROM users u JOIN companies c ON c.id = u.company_id WHERE u.external_id = 'CCURE_9000_P1'"));
        Assert.Equal("Guests:1", Scalar("SELECT c.name || ':' || u.is_visitor FROM users u JOIN companies c ON c.id = u.company_id WHERE u.external_id = 'CCURE_9000_P2'"));
        Assert.Equal(0L, Convert.ToInt64(Scalar("SELECT is_visitor FROM users WHERE external_id = 'CCURE_9000_P1'")));
    }

    [Fact]
    public void RefusedSession_IsReportedByGetStatus_AndTheSyncSavesNothing()
    {
        Start(Settings("wrong"));
        Assert.Contains("CCURE_9000 not connected: CCURE refused the session: 401", (string)Scalar("SELECT data FROM server_logs WHERE data LIKE 'CCURE_9000 not connected%'"));
        modDataManagerHost.DataManagerSync(Guid.Empty, modXPEModelDataTypes.SyncType.Full);
        Assert.Equal(0L, Convert.ToInt64(Scalar("SELECT COUNT(*) FROM users WHERE external_id LIKE 'CCURE_9000_%'")));
    }
}
