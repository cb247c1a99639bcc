Imports System.Data.Common
Imports System.Net
Imports System.Windows.Forms
Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntryServer
Imports XPressEntryServicesHost.modXpressEntry
Imports XPressEntryServicesHost.modXPEServices
Imports Xunit

''' <summary>The XPressEntry services as the server's start-up starts them on this machine (serviceserver).</summary>
Public Class ServicesTests
    Implements IDisposable

    ''' <summary>
    ''' Ids of the rows seeded by the constructor and the port the occupancy page listens on. xUnit
    ''' makes a new instance for each test, so each test gets its own database and its own start of
    ''' the services, and Dispose stops them again.
    ''' </summary>
    Private ReadOnly m_iUserID, m_iBadgeID, m_iReaderID, m_iBuildingID, m_iWebPort As Integer

    ''' <summary>
    ''' Takes alternating field names and values, so ("users", "first_name", "Pat", "last_name",
    ''' "Lee") gives the fields first_name, last_name and their values in the same order. An odd
    ''' count of arguments would read past the end of the array. A failed insert fails the test with
    ''' the database's error text; the result is the id InsertRecord writes back into iID, which
    ''' starts at -1.
    ''' </summary>
    Private Shared Function Insert(sTable As String, ParamArray fieldsAndValues As Object()) As Integer
        Dim lstFields As New List(Of String), lstValues As New List(Of Object)
        For i = 0 To fieldsAndValues.Length - 1 Step 2
            lstFields.Add(CStr(fieldsAndValues(i)))
            lstValues.Add(fieldsAndValues(i + 1))
        Next
        Dim sErr As String = "", iID As Integer = -1
        Assert.True(InsertRecord(lstFields, lstValues, sTable, g_sConn, 0, Nothing, Nothing, sErr, True, iID), sErr)
        Return iID
    End Function

    ''' <summary>
    ''' A database of the start-up's own path with Pat Lee (badge 1001, group All Access) and an
    ''' RFID reader at the Test Door; the occupancy page on a free port of this machine.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(GetType(RFIDReaderDrivers.UHF_AWID))   ' the stand-in reader's driver, loaded for the services to find
        ' NewDatabase replaces g_sGlobalINIFolder and g_Settings, so every global read after this
        ' refers to the new database.
        TreeTests.NewDatabase()
        ' The Building zone and the Test Door come with the database the tool creates; their ids
        ' are looked up by name, not assumed.
        m_iBuildingID = CInt(ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Building'"))
        m_iUserID = Insert("users", "first_name", "Pat", "last_name", "Lee")
        m_iBadgeID = Insert("badges", "user_id", m_iUserID, "badge_no", "1001")
        Insert("groups_users", "group_id", CInt(ExecuteScalarQuery("SELECT id FROM groups WHERE name = 'All Access'")), "user_id", m_iUserID)
        Dim iRFID = Insert("rfid_readers", "name", "Gate", "rfid_reader_type_id", CInt(Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.UHF_AWID), "ip_address", "127.0.0.1", "port", 5084, "enabled", True)
        ' Antenna 1 of the RFID reader is tied to the Test Door, so a tag it sees is handled as a
        ' scan at that door, which the tag test checks as an entry into Building.
        m_iReaderID = Insert("readers", "name", "Gate antenna", "door_id", CInt(ExecuteScalarQuery("SELECT id FROM doors WHERE name = 'Test Door'")), "rfid_reader_id", iRFID, "antenna_port", 1, "rfid_entry_mode", 1)
        m_iWebPort = FreePort()
        ' The port must be saved as ServerPort before the services start, because the occupancy
        ' page test connects to the port saved here.
        Insert("settings", "name", "ServerPort", "value", CStr(m_iWebPort))
        ' Method 1 makes the services run in this process, so start-up has to answer RunningLocal,
        ' which the next assert checks.
        SetSynchronizer(1)
        Dim sMessage As String = ""
        Assert.True(APIServicesState.RunningLocal = StartupOrConnectToXPEServices(sMessage), sMessage)
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the operating system pick an unused loopback port. The listener is stopped
        ' at once so that the services, or nobody at all, can take the port.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>The server's settings as its switches set them: 1 serviceserver, 2 remoteserver=localhost.</summary>
    Friend Shared Sub SetSynchronizer(iMethod As Integer)
        Settings("SynchronizerMachineName") = "localhost"
        Settings("SynchronizerMethod") = iMethod
    End Sub

    ''' <summary>The window's user settings (My.Settings).</summary>
    Friend Shared Function Settings() As System.Configuration.ApplicationSettingsBase
        ' My.Settings is not reachable from the test assembly, so the settings class is found by
        ' name and its shared Default instance read. That instance is shared by every test in the
        ' process, so values set here carry over to later tests.
        Return CType(GetType(frmMain).Assembly.GetType("XPressEntryServer.My.MySettings").GetProperty("Default").GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping after every test frees the web port and the reader for the next test's start.
        StopXPEServices()
    End Sub

    Private Sub PutInZone(iUserID As Integer, iZoneID As Integer)
        ' A user_occupancy row uses the user's id as its own id and places that user in the given
        ' zone, which is what the zone counts below count.
        Insert("user_occupancy", "id", iUserID, "current_zone_id", iZoneID, "current_zone_timestamp", DateTime.UtcNow)
    End Sub

    <Fact>
    Public Sub WindowCalls_ZonesAndAlarmsCountAnsweredByTheStartedServices()
        PutInZone(m_iUserID, m_iBuildingID)
        Insert("alarm_activities", "description", "Panic", "timestamp", DateTime.UtcNow)
        Dim sErr As String = ""
        ' One occupant in Building and one alarm that has not been acknowledged give counts of 1
        ' through the window's service client.
        Assert.Equal(1, g_cXPEAPIServiceClient.GetZones(sErr).Single(Function(z) z.id = m_iBuildingID).zone_occupancy)
        Assert.Equal(1, g_cXPEAPIServiceClient.GetAlarmsCount())

        PutInZone(Insert("users", "first_name", "Sam", "last_name", "Roe"), m_iBuildingID)
        ExecuteNonQuery("UPDATE alarm_activities SET acknowledged = 1", sErr, Nothing, Nothing, 0)
        ' A second occupant and acknowledging every alarm give 2 and 0, so each call reads the
        ' current rows rather than repeating its first answer.
        Assert.Equal(2, g_cXPEAPIServiceClient.GetZones(sErr).Single(Function(z) z.id = m_iBuildingID).zone_occupancy)
        Assert.Equal(0, g_cXPEAPIServiceClient.GetAlarmsCount())
    End Sub

    <Fact>
    Public Sub ExitUser_ThroughTheServicesMovesTheUserOutOfEveryZone()
        PutInZone(m_iUserID, m_iBuildingID)
        Dim sError As String = ""
        Assert.True(XPE_ExitUser(m_iUserID, m_iReaderID, "Exited manually on Server", sError), sError)
        Assert.Equal(0, GetZoneOccupancy(-1))
        ' The exit is kept as a badge activity that starts in Building and carries the notes
        ' passed to XPE_ExitUser.
        Assert.Equal("Exited manually on Server", ExecuteScalarQuery("SELECT notes FROM badge_activities WHERE user_id = " & m_iUserID & " AND zone_start_id = " & m_iBuildingID))
    End Sub

    <Fact>
    Public Sub RfidTag_SeenWhileTheServicesRunBecomesAnActivity()
        ' The services make one driver per enabled rfid_readers row. Single fails unless there is
        ' exactly the one the constructor added, and the cast gives access to ScanTags.
        Dim reader = CType(g_cXPEServiceHost.RFID.GetRFIDReaderList().Values.Single(), RFIDReaderDrivers.UHF_AWID)
        reader.ScanTags("1001")
        ' Badge 1001 belongs to the seeded user in the All Access group, so its scan is granted
        ' and ends in Building.
        Assert.Equal(1L, CLng(ExecuteScalarQuery("SELECT COUNT(id) FROM badge_activities WHERE entry_granted = 1 AND badge_id = " & m_iBadgeID & " AND zone_end_id = " & m_iBuildingID)))
    End Sub

    <Fact>
    Public Sub WindowStartedWithTheServices_ShowsTheirScansLogEntriesAndSyncs()
        ' A CCURE 9000 data manager whose server does not answer: its syncs run and fail.
        g_Settings.DataManagerSettingsList = New List(Of Hashtable) From {New Hashtable From {{"data_manager_type", CInt(DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.CCURE_9000)},
            {"dm_guid", Guid.NewGuid()}, {"enable_data_manager", True}, {"server_ip", "127.0.0.1:" & FreePort()}, {"login", "xpe"}, {"password", "secret"}}}
        ' The answerer has to exist before Start so that its timer can answer the login dialog
        ' that Start opens; disposing it clears the login for later tests.
        Using login As New WindowStartTests.LoginAnswerer(), frm As New frmMain()
            Assert.True(WindowStartTests.Start(frm))
            WindowStartTests.ShowAfterStart(frm)
            Dim tabServerActivity = WindowStartTests.Member(Of TabPage)(frm, "tabServerActivity")
            WindowStartTests.Member(Of TabControl)(frm, "tcMainTabs").SelectedTab = tabServerActivity
            ' The Selecting handler is invoked directly, with the arguments of a selection of the
            ' activity tab, so the window does what it does when a user picks that tab.
            WindowStartTests.Run(frm, "tcMainTabs_Selecting", frm, New TabControlCancelEventArgs(tabServerActivity, 0, False, TabControlAction.Selecting))
            Dim reader = CType(g_cXPEServiceHost.RFID.GetRFIDReaderList().Values.Single(), RFIDReaderDrivers.UHF_AWID)
            reader.ScanTags("1001")
            ' Seen again in the zone it entered: not saved, which the services log.
            reader.ScanTags("1001")
            Dim tsLblPartial = WindowStartTests.Member(Of ToolStripItem)(frm, "tsLblPartial")
            Dim lstColors As New List(Of Drawing.Color)
            ' Every back colour the label takes is recorded, so the order of the changes can be
            ' compared at the end.
            AddHandler tsLblPartial.BackColorChanged, Sub() lstColors.Add(tsLblPartial.BackColor)
            WindowStartTests.Run(frm, "tsLblPartial_DoubleClick", frm, EventArgs.Empty)
            ' The sync reports from the services' thread; the window takes its reports in its own.
            Dim swWait = Stopwatch.StartNew()
            Do
                ' DoEvents pumps the window's message queue so that reports handed to the window's
                ' thread get run. The loop ends after two colour changes or after five seconds,
                ' and the asserts then show which of the two happened.
                Application.DoEvents()
            Loop Until lstColors.Count = 2 OrElse swWait.ElapsedMilliseconds > 5000
            ' The first row of the recent activity grid holds the name of the user whose tag was
            ' scanned.
            Assert.Equal("Pat Lee", WindowStartTests.Member(Of DataGridView)(frm, "dgvRecentAct").Rows(0).Cells(0).Value)
            Assert.Contains(WindowStartTests.Member(Of DataGridView)(frm, "dgvServerLog").Rows.Cast(Of DataGridViewRow)(),
                            Function(r) CStr(CType(r.DataBoundItem, DataRowView)("Data")).StartsWith("Activity was not saved"))
            ' Exactly two changes, in this order: the label turns LimeGreen, then goes back to
            ' Transparent.
            Assert.Equal({Drawing.Color.LimeGreen, Drawing.Color.Transparent}, lstColors)
        End Using
    End Sub

    <Fact>
    Public Sub OccupancyPage_AndItsDownloadShowTheZonesAndTheirPeople()
        PutInZone(m_iUserID, m_iBuildingID)
        Using web As New WebClient()
            Dim sBase = "http://127.0.0.1:" & m_iWebPort & "/"
            ' The root page lists each zone as a link to its own page, with the zone's occupant
            ' count in the next cell.
            Assert.Contains("<a href=""/" & m_iBuildingID & "/"">Building</a></td><td>1</td>", web.DownloadString(sBase))
            Assert.Contains("<td>Pat Lee</td>", web.DownloadString(sBase & m_iBuildingID & "/"))
            ' Adding /download to a zone's page gives that zone's occupants as CSV, served with a
            ' text/csv content type.
            Dim sCsv = web.DownloadString(sBase & m_iBuildingID & "/download")
            Assert.StartsWith("text/csv", web.ResponseHeaders("Content-Type"))
            Assert.Contains(",Pat Lee", sCsv)
            Assert.Contains("location.reload", web.DownloadString(sBase & "js/occupancy.js"))
        End Using
    End Sub

End Class
