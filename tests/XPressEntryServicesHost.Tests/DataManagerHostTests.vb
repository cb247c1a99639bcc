Imports System.Web.Script.Serialization
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models.modXPEModelDataTypes
Imports XPressEntryServicesHost
Imports Xunit

''' <summary>The data-manager host with the CCURE 9000 plug-in of its DataManagers folder, on the CCURE REST stand-in.</summary>
Public Class DataManagerHostTests
    Implements IDisposable

    ''' <summary>
    ''' The login and password given here must match the ones in the data manager settings each test
    ''' saves. The server starts in the constructor and is disposed in Dispose.
    ''' </summary>
    Private ReadOnly m_ccure As New CCURE9000REST.CcureRestServer("xpe", "secret")

    Public Sub New()
        ' Each test instance gets a new SQLite file named by a GUID.
        g_sConn = "Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), "xpe_" & Guid.NewGuid().ToString("N") & ".db3")
        g_iConnType = DB_TYPES.SQLITE
        g_Settings = Nothing
        Dim sErr As String = ""
        ' The tables are made by the database tool's code directly, without an ini folder.
        Assert.True(XPressEntryDatabaseTool.modDatabaseXPE.CreateDatabaseTables(sErr, Nothing, False), sErr)
        Dim host As New cXPEServiceHost(g_sConn, DB_TYPES.SQLITE)
        m_ccure.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The data managers are stopped before the REST server goes away.
        StopDataManagers()
        m_ccure.Dispose()
    End Sub

    Private Sub Put(sType As String, ParamArray fieldsAndValues As Object())
        Dim o As New Dictionary(Of String, Object)
        For i = 0 To fieldsAndValues.Length - 1 Step 2
            o(CStr(fieldsAndValues(i))) = fieldsAndValues(i + 1)
        Next
        Using wc As New Net.WebClient()
            ' The name/value pairs become one JSON object sent by PUT to /api/objects, with the
            ' type as a query value. Escaping is needed because types hold spaces, e.g. "Time
            ' Interval" becomes Time%20Interval.
            wc.UploadString("http://" & m_ccure.Address & "/api/objects?type=" & Uri.EscapeDataString(sType), "PUT", New JavaScriptSerializer().Serialize(o))
        End Using
    End Sub

    Private Shared Function Scalar(sSQL As String) As Object
        Return ExecuteScalarQuery(sSQL)
    End Function

    <Fact>
    Public Sub FullSync_ThroughDataManagerSync_SavesWhatThePluginFromItsFolderRaises()
        Put("Clearance", "ObjectID", "C1", "Name", "All Doors")
        Put("Reader", "ObjectID", "R1", "Name", "Main Reader")
        Put("LanneDex.NextGen.Common.SecurityObjects.Area", "ObjectID", "A1", "Name", "Lobby")
        Put("LanneDex.NextGen.Common.SecurityObjects.Area", "ObjectID", "A2", "Name", "Office")
        ' The outside area A1 is expected to become the door's zone_1, which the asserts read as
        ' Lobby.
        Put("LanneDex.NextGen.Common.SecurityObjects.Door", "ObjectID", "D1", "Name", "Front Door", "AreaOutsideID", "A1", "AreaInsideID", "A2")
        Put("Schedule", "ObjectID", "S1", "Name", "Office Hours")
        Put("Time Interval", "ObjectID", "T1", "ScheduleID", "S1", "StartTime", "08:00", "EndTime", "17:00", "Days", "Monday,Friday")
        For Each p In {"P1,Pat,Lee", "P2,Kim,Wu", "P3,Ana,Ruiz"}
            Dim a = p.Split(","c)
            Put("Personnel", "ObjectID", a(0), "FirstName", a(1), "LastName", a(2))
        Next
        Put("Credential", "ObjectID", "K1", "PersonnelID", "P1", "CardNumber", "4242")
        ' One clearance item grants a reader and the other an area, both on schedule S1, so they
        ' land in groups_readers and groups_zones.
        Put("Clearance Item", "ObjectID", "I1", "ClearanceID", "C1", "ItemType", "Reader", "ItemID", "R1", "ScheduleID", "S1")
        Put("Clearance Item", "ObjectID", "I2", "ClearanceID", "C1", "ItemType", "Area", "ItemID", "A2", "ScheduleID", "S1")
        Put("Personnel Clearance Pair Not Expiring", "ObjectID", "G1", "ClearanceID", "C1", "PersonnelID", "P1")

        Dim gDM = Guid.NewGuid()
        g_Settings.DataManagerSettingsList = New List(Of Hashtable) From {New Hashtable From {
            {"data_manager_type", CInt(DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.CCURE_9000)}, {"dm_guid", gDM}, {"enable_data_manager", True},
            {"server_ip", m_ccure.Address}, {"login", "xpe"}, {"password", "secret"}, {"page_size", 2}}}
        StartDataManagers()
        ' The asserts follow with no wait, so the test relies on this sync being finished when the
        ' call returns.
        DataManagerSync(Guid.Empty, SyncType.Full)

        ' External ids are the data manager type's prefix joined to the source ObjectID, so P1
        ' becomes CCURE_9000_P1.
        Dim iPat = CInt(Scalar("SELECT id FROM users WHERE external_id = 'CCURE_9000_P1' AND first_name = 'Pat'"))
        Assert.Equal(3L, CLng(Scalar("SELECT COUNT(*) FROM users WHERE external_id LIKE 'CCURE_9000_%'")))
        Assert.Equal(CLng(iPat), CLng(Scalar("SELECT user_id FROM badges WHERE badge_no = '4242'")))
        Assert.Equal("Lobby", Scalar("SELECT z.name FROM doors d JOIN zones z ON z.id = d.zone_1_id WHERE d.name = 'Front Door'"))
        Assert.Equal(CLng(iPat), CLng(Scalar("SELECT gu.user_id FROM groups_users gu JOIN groups g ON g.id = gu.group_id WHERE g.name = 'All Doors'")))
        Assert.Equal("Main Reader", Scalar("SELECT r.name FROM groups_readers gr JOIN readers r ON r.id = gr.reader_id JOIN timezones t ON t.id = gr.timezone_id WHERE t.name = 'Office Hours'"))
        Assert.Equal("Office", Scalar("SELECT z.name FROM groups_zones gz JOIN zones z ON z.id = gz.zone_id WHERE gz.external_id = 'CCURE_9000_I2'"))
        Assert.True(CBool(Scalar("SELECT monday FROM timezone_intervals WHERE external_id = 'CCURE_9000_T1'")))
        ' The table state row records which data manager, by its guid, last synced users.
        Assert.Equal(gDM, CType(Scalar("SELECT dm_guid FROM datamanager_table_states WHERE name = 'users_last_modified'"), Guid))
        Assert.NotEqual("", CStr(g_Settings.DataManagerSettingsList.Single()("data_manager_full_sync_last_run")))
    End Sub

    <Fact>
    Public Sub StartedDataManagers_RunTheSyncsTheirFrequenciesMakeDue_NotOnesRunLately_NorOnesOfNoFrequency()
        Put("Personnel", "ObjectID", "P1", "FirstName", "Pat", "LastName", "Lee")
        ' Five minutes ago is inside the 60 frequency, so the partial sync is not yet due.
        Dim sPartialRun = DateTime.Now.AddMinutes(-5).ToString("yyyy-MM-dd HH:mm:ss")
        g_Settings.DataManagerSettingsList = New List(Of Hashtable) From {New Hashtable From {
            {"data_manager_type", CInt(DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.CCURE_9000)}, {"dm_guid", Guid.NewGuid()}, {"enable_data_manager", True},
            {"server_ip", m_ccure.Address}, {"login", "xpe"}, {"password", "secret"}, {"dm_full_sync_frequency", "60"},
            {"dm_partial_sync_frequency", "60"}, {"data_manager_partial_sync_last_run", sPartialRun}, {"dm_occupancy_sync_frequency", ""}, {"dm_activity_sync_frequency", "60"}}}
        StartDataManagers()
        ' The syncs run in the order full, partial, occupancy, activity: the activity sync's last run ends the check.
        Dim ht As Hashtable = Nothing
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do
            Threading.Thread.Sleep(200)
            ' The settings list is saved in the settings table as Base64 of the serialized list.
            ' It is polled every 200 ms for up to 15 seconds, until the activity stamp appears.
            ht = CType(Ralvaria.Utilities.modGeneral.DeSerializeDataFromB64(CStr(Scalar("SELECT value FROM settings WHERE name = 'DataManagerSettingsList'"))), List(Of Hashtable)).Single()
        Loop Until ht.ContainsKey("data_manager_activity_sync_last_run") OrElse sw.Elapsed.TotalSeconds > 15
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM users WHERE external_id = 'CCURE_9000_P1'")))
        Assert.True(ht.ContainsKey("data_manager_full_sync_last_run"))
        ' The partial stamp comes back unchanged, so that sync did not run.
        Assert.Equal(sPartialRun, ht("data_manager_partial_sync_last_run"))
        Assert.False(ht.ContainsKey("data_manager_occupancy_sync_last_run"))
    End Sub

End Class
