Imports System.Reflection
Imports System.Windows.Forms
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Forms
Imports XPressEntryServer
Imports XPressEntryServicesHost.modXpressEntry
Imports XPressEntryServicesHost.modXPEControlMessages
Imports Xunit

''' <summary>
''' Tests of the messages tab, the manual enter and exit window, the handheld database compare, and
''' saved settings. Each test starts from TreeTests.NewDatabase.
''' </summary>
Public Class MessagesAndToolsTests

    ''' <summary>Runs one of the main window's event handlers, as its control does.</summary>
    Private Shared Sub RunHandler(frm As frmMain, sName As String, e As EventArgs)
        ' Passes the window itself as sender. An exception thrown in the handler surfaces as a
        ' TargetInvocationException.
        GetType(frmMain).GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm, e})
    End Sub

    ''' <summary>One of a window's controls (Friend members of the program).</summary>
    Private Shared Function Member(Of T)(frm As Form, sName As String) As T
        ' Takes any Form, so it also reaches the controls of frmManualEnterExit and frmSettings1.
        Return CType(frm.GetType().GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), T)
    End Function

    Private Shared Function NewUser(sLastName As String) As Integer
        ' Adds a user named Ann with the given last name and returns the new id filled by
        ' InsertRecord.
        Dim sErr As String = "", iID As Integer = -1
        Assert.True(InsertRecord(New List(Of String) From {"first_name", "last_name"}, New List(Of Object) From {"Ann", sLastName}, "users", g_sConn, 0, Nothing, Nothing, sErr, True, iID), sErr)
        Return iID
    End Function

    <Fact>
    Public Sub Messages_CommandIsStoredForTheCheckedHandheldAndSelectingAMessageAcknowledgesIt()
        TreeTests.NewDatabase()
        Dim sErr As String = "", iReaderID As Integer = -1
        ' One reader named HH1. Its id is used to find its item in the readers list.
        Assert.True(InsertRecord(New List(Of String) From {"name", "guid"}, New List(Of Object) From {"HH1", "hh-guid-1"}, "readers", g_sConn, 0, Nothing, Nothing, sErr, True, iReaderID), sErr)
        Using frm As New frmMain()
            ' Set as if the database held an administrator user, before the tab is selected.
            GetType(frmMain).GetField("m_bDBContainsAdminUser", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, True)
            Dim tabMessages = Member(Of TabPage)(frm, "tabMessages")
            Member(Of TabControl)(frm, "tcMainTabs").SelectedTab = tabMessages
            RunHandler(frm, "tcMainTabs_Selecting", New TabControlCancelEventArgs(tabMessages, 0, False, TabControlAction.Selecting))
            Dim cboMessageType = Member(Of ComboBox)(frm, "cboMessageType"), clbMessageReaders = Member(Of CheckedListBox)(frm, "clbMessageReaders")
            ' The type and reader items are ItemWithID, so they are matched by ID rather than by
            ' text or list position.
            cboMessageType.SelectedItem = cboMessageType.Items.Cast(Of ItemWithID)().Single(Function(i) CInt(i.ID) = XPE_CONTROL_MESSAGES.RESTART_SOFTWARE)
            Dim iHandheld As Integer = clbMessageReaders.Items.Cast(Of ItemWithID)().ToList().FindIndex(Function(i) CInt(i.ID) = iReaderID)
            ' The reader is both selected and checked before the canned message is sent.
            clbMessageReaders.SetSelected(iHandheld, True)
            clbMessageReaders.SetItemChecked(iHandheld, True)
            RunHandler(frm, "btnSendCanned_Click", EventArgs.Empty)

            ' Sending leaves exactly one row in messages, with the restart type and the reader's
            ' id.
            Dim rows As DataRowCollection = GetDataRowsBySQL("SELECT message_type, reader_id, acknowledged FROM messages")
            Assert.Equal(1, rows.Count)
            Assert.Equal(CInt(XPE_CONTROL_MESSAGES.RESTART_SOFTWARE), CInt(rows(0)("message_type")))
            Assert.Equal(iReaderID, CInt(rows(0)("reader_id")))
            ' A message of a user shows the user's name.
            ExecuteNonQuery("UPDATE messages SET user_id = " & NewUser("Sender"))
            frm.LoadMessagesTab()

            ' Marked unread from the list's menu, the message is acknowledged again when it is selected.
            Dim dgvMessages = Member(Of DataGridView)(frm, "dgvMessages")
            dgvMessages.Rows(0).Selected = True
            ' The menu item clears acknowledged on the selected message, as the next assert reads
            ' back.
            RunHandler(frm, "MarkUnacknowledgedToolStripMenuItem_Click", EventArgs.Empty)
            Assert.False(CBool(ExecuteScalarQuery("SELECT acknowledged FROM messages")))
            ' Clearing and reselecting the row raises a new selection change. That sets
            ' acknowledged again and fills txtMsgName with the user's "Last, First".
            dgvMessages.ClearSelection()
            dgvMessages.Rows(0).Selected = True
            Assert.True(CBool(ExecuteScalarQuery("SELECT acknowledged FROM messages")))
            Assert.Equal("Sender, Ann", Member(Of TextBox)(frm, "txtMsgName").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ManualEnterExit_MovesTheUserIntoTheChosenZoneThenOutsideAndRefusesAnUnknownUser()
        TreeTests.NewDatabase()
        Dim iUserID As Integer = NewUser("Manual")
        Dim iBuildingID As Integer = CInt(ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Building'"))
        ' user_occupancy is keyed by user id and holds the zone the user is now in.
        Dim sCurrentZone As String = "SELECT current_zone_id FROM user_occupancy WHERE id = " & iUserID
        Dim sErr As String = ""
        Using frm As New frmManualEnterExit()
            frm.Show()
            ' The ids are set as Long, matching the type given to the combo boxes' selected
            ' values.
            Member(Of ComboBox)(frm, "cboUser").SelectedValue = CLng(iUserID)
            Member(Of ComboBox)(frm, "cboZone").SelectedValue = CLng(iBuildingID)
            Member(Of Button)(frm, "btnEnter").PerformClick()
            Assert.Equal(iBuildingID, CInt(ExecuteScalarQuery(sCurrentZone)))
            ' Exit moves the user to the zone flagged zone_outside.
            Member(Of Button)(frm, "btnExit").PerformClick()
            Assert.Equal(CInt(ExecuteScalarQuery("SELECT id FROM zones WHERE zone_outside <> 0")), CInt(ExecuteScalarQuery(sCurrentZone)))
            ' An id 100 above the only user is unused in the new database, so the call returns
            ' False and fills sErr.
            Assert.False(frm.EnterUserIntoZone(iUserID + 100, iBuildingID, sErr))
        End Using
        ' The enter and the exit each left one granted activity for the user, so the count is two.
        Assert.Equal(2, CInt(ExecuteScalarQuery("SELECT COUNT(*) FROM badge_activities WHERE entry_granted <> 0 AND user_id = " & iUserID)))
        Assert.StartsWith("User not found", sErr)
    End Sub

    <Fact>
    Public Sub HandheldDatabaseCompare_ReportsTheRowsTheHandheldLacksAndAMissingFile()
        TreeTests.NewDatabase()
        Dim iUserID As Integer = NewUser("Compare")
        Dim sErr As String = ""
        ' The server gets a badge for the user, while the handheld's users and badges tables stay
        ' empty.
        Assert.True(InsertRecord(New List(Of String) From {"user_id", "badge_no"}, New List(Of Object) From {iUserID, "1234"}, "badges", g_sConn, 0, Nothing, Nothing, sErr), sErr)
        ' The handheld's file, made from the handheld's own table statements; users and badges stay empty.
        Dim sHandheld As String = g_sGlobalINIFolder & "handheld.db3"
        ' Opening a SQLite connection on a path that does not exist creates the file.
        Using conn = NewDBConnection("Data Source=" & sHandheld, DB_TYPES.SQLITE)
            conn.Open()
            ' The handheld schema comes from another assembly, loaded by name. Both methods return
            ' Hashtables whose values are SQL statements, and each statement must give a result of
            ' zero or more.
            Dim modDatabaseXPE As Type = Type.GetType("XPressEntryDatabaseTool.modDatabaseXPE, XPressEntryDatabaseTool", True)
            For Each sName As String In {"GenerateXPEHandheldDatabaseTablesSQL", "GetCreateUsersBadgesStatements"}
                Dim ht As Hashtable = CType(modDatabaseXPE.GetMethod(sName).Invoke(Nothing, Nothing), Hashtable)
                For Each sSQL As String In ht.Values
                    Assert.True(ExecuteNonQuery(sSQL, sErr, conn) >= 0, sErr)
                Next
            Next
            ' A versions table is added by hand; its result is not checked.
            ExecuteNonQuery("CREATE TABLE versions (id INTEGER PRIMARY KEY, name VARCHAR(255), version VARCHAR(255))", sErr, conn)
            ' The user's zone, which the handheld keeps in users_last_zone and the server in user_occupancy.
            Assert.True(ExecuteNonQuery("INSERT INTO users_last_zone (id) VALUES (" & iUserID & ")", sErr, conn) > 0, sErr)
        End Using
        ' The server gets the matching occupancy row for the user.
        Assert.True(InsertRecord(New List(Of String) From {"id"}, New List(Of Object) From {iUserID}, "user_occupancy", g_sConn, 0, Nothing, Nothing, sErr), sErr)

        ' Events can arrive on another thread, so each add is locked. ComparisonFinished sets the
        ' reset event that the test waits on.
        Dim lstEvents As New List(Of String())
        Dim evDone As New Threading.ManualResetEvent(False)
        ' Each event is kept as five strings: the compare type, the handheld value, the server
        ' value, the result text, and the result as text, such as GOOD or BAD.
        Dim onEvent As cHandheldDatabaseCompare.CompareEventEventHandler = Sub(sType, sHH, sServer, sResult, r)
                                                                           SyncLock lstEvents
                                                                               lstEvents.Add({sType, sHH, sServer, sResult, r.ToString()})
                                                                           End SyncLock
                                                                       End Sub
        Dim onFinished As cHandheldDatabaseCompare.ComparisonFinishedEventHandler = Sub() evDone.Set()
        ' The events are Shared, so the handlers are removed in Finally to keep them from
        ' receiving events after this test.
        AddHandler cHandheldDatabaseCompare.CompareEvent, onEvent
        AddHandler cHandheldDatabaseCompare.ComparisonFinished, onFinished
        Try
            ' The test waits up to a minute for ComparisonFinished.
            cHandheldDatabaseCompare.RunCheckDatabase(sHandheld)
            Assert.True(evDone.WaitOne(60000))
            ' users has 0 rows on the handheld and a nonzero count on the server, so it is BAD.
            ' holidays and users_last_zone compare GOOD. The server's user has no handheld row,
            ' which gives a BAD Data event.
            Assert.Contains(lstEvents, Function(a) a(0) = "Count" AndAlso a(3) = "users" AndAlso a(1) = "0" AndAlso a(2) <> "0" AndAlso a(4) = "BAD")
            Assert.Contains(lstEvents, Function(a) a(0) = "Count" AndAlso a(3) = "holidays" AndAlso a(4) = "GOOD")
            Assert.Contains(lstEvents, Function(a) a(0) = "Count" AndAlso a(3) = "users_last_zone" AndAlso a(1) = "1" AndAlso a(4) = "GOOD")
            Assert.Contains(lstEvents, Function(a) a(0) = "Data" AndAlso a(3) = "users HH Row not found for id: " & iUserID AndAlso a(4) = "BAD")

            lstEvents.Clear()
            ' For a file that does not exist, the test waits only until an event arrives. Exactly
            ' one event must come, and its result text must be "Must specify a file".
            cHandheldDatabaseCompare.RunCheckDatabase(g_sGlobalINIFolder & "missing.db3")
            Assert.True(Threading.SpinWait.SpinUntil(Function() lstEvents.Count > 0, 10000))
            Assert.Equal("Must specify a file", lstEvents.Single()(3))
        Finally
            RemoveHandler cHandheldDatabaseCompare.CompareEvent, onEvent
            RemoveHandler cHandheldDatabaseCompare.ComparisonFinished, onFinished
        End Try
    End Sub

    <Fact>
    Public Sub Settings_AreSavedAndReadBack()
        TreeTests.NewDatabase()
        ' The window's own settings: hiding the zone tree is saved and read back at the next start.
        Dim settings As Configuration.ApplicationSettingsBase = CType(GetType(frmMain).Assembly.GetType("XPressEntryServer.My.MySettings").GetProperty("Default", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Configuration.ApplicationSettingsBase)
        ' The current value is kept and written back in Finally, so the saved setting is the same
        ' after the test.
        Dim bHidden As Boolean = CBool(settings("_ZonesDoorsHidden"))
        Try
            Using frm As New frmMain()
                ' While the window loads, restoring the menu's state saves nothing.
                Member(Of ToolStripMenuItem)(frm, "HideManwayToolStripMenuItem").Checked = Not bHidden
                RunHandler(frm, "ManwayToolStripMenuItem_Click", EventArgs.Empty)
                settings.Reload()
                Assert.Equal(bHidden, CBool(settings("_ZonesDoorsHidden")))
                ' Once m_bLoadingForm is False, the same handler saves the opposite value, which
                ' is seen after Reload.
                frm.m_bLoadingForm = False
                RunHandler(frm, "ManwayToolStripMenuItem_Click", EventArgs.Empty)
            End Using
            settings.Reload()
            Assert.Equal(Not bHidden, CBool(settings("_ZonesDoorsHidden")))
            ' A program setting changed in the Settings window, as its grid changes it, is saved to table settings.
            Using frmSettings As New frmSettings1()
                frmSettings.Show()
                Dim pg = Member(Of PropertyGrid)(frmSettings, "pgSettings")
                ' The grid's selected item is walked up to the root. The root's children are
                ' categories, their children are properties, and NCZone is found by its label.
                Dim root As GridItem = pg.SelectedGridItem
                While root.Parent IsNot Nothing
                    root = root.Parent
                End While
                Dim item = root.GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).Single(Function(gi) gi.Label = "NCZone")
                ' The value is set on g_Settings through the property descriptor. The grid's
                ' protected OnPropertyValueChanged is then called with the old value "Zone",
                ' raising the event the program saves on.
                item.PropertyDescriptor.SetValue(g_Settings, "Area")
                GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pg, {New PropertyValueChangedEventArgs(item, "Zone")})
            End Using
            ' A settings object read fresh from the database returns Area, so the change reached
            ' the settings table.
            Assert.Equal("Area", New XPressEntry.cProgramSettings(New Ralvaria.Utilities.cDb(g_sConn, Ralvaria.Utilities.cDb.GetDbConnNameType(DB_TYPES.SQLITE))).NCZone)
        Finally
            settings("_ZonesDoorsHidden") = bHidden
            settings.Save()
        End Try
    End Sub

End Class
