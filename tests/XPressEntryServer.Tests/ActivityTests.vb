Imports System.Reflection
Imports System.Windows.Forms
Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntry.modLoggedInUser
Imports XPressEntryServer
Imports XPressEntryServicesHost.modXpressEntry
Imports Xunit

''' <summary>
''' Tests of the main window's activity views. Each test starts from TreeTests.NewDatabase, inserts
''' rows with InsertRecord, and reaches frmMain's non-public controls and handlers by reflection. It
''' then checks the grids, the list views and the database, and expects no dialog to have been
''' shown.
''' </summary>
Public Class ActivityTests

    ''' <summary>
    ''' Reads a non-public instance property of frmMain by name and casts it to T. If a control is
    ''' renamed, GetProperty returns Nothing and the GetValue call throws a NullReferenceException
    ''' instead of failing an assert.
    ''' </summary>
    Private Shared Function Member(Of T)(frm As frmMain, sName As String) As T
        Return CType(GetType(frmMain).GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), T)
    End Function

    ''' <summary>
    ''' Counts the grid's rows without the placeholder new row that an editable DataGridView adds at
    ''' the end. An empty grid that allows adding rows therefore gives 0, not 1.
    ''' </summary>
    Private Shared Function RowCount(dgv As DataGridView) As Integer
        Return dgv.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow)
    End Function

    ''' <summary>
    ''' Invokes a non-public instance method of frmMain with the given arguments in order. An
    ''' exception thrown inside the method arrives wrapped in a TargetInvocationException.
    ''' </summary>
    Private Shared Function Run(frm As frmMain, sName As String, ParamArray args As Object()) As Object
        Return GetType(frmMain).GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, args)
    End Function

    ''' <summary>Answers the program's modal dialogs as a user would, and keeps their texts.</summary>
    Private Class DialogAnswerer
        Implements IDisposable
        ''' <summary>
        ''' Holds the text of each dialog answered, in the order they appeared. The tests assert
        ''' that it stays empty, so an unexpected message box fails the test and its text shows in
        ''' the failure message.
        ''' </summary>
        Public ReadOnly Texts As New List(Of String)
        ''' <summary>
        ''' A Windows Forms timer, so Tick runs on the UI thread. A modal dialog keeps the message
        ''' loop pumping, so every 100 ms the timer sees the dialogs opened by the code under test.
        ''' </summary>
        Private ReadOnly m_tmr As New Timer With {.Interval = 100}

        Public Sub New(eAnswer As DialogResult)
            AddHandler m_tmr.Tick, Sub()
                                       ' ToList copies the modal forms first, because setting
                                       ' DialogResult closes a form and changes
                                       ' Application.OpenForms while the loop runs.
                                       For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                           ' Prefers the first private string field whose name
                                           ' contains "text", for a form that keeps its message
                                           ' there. Otherwise it falls back to the window caption.
                                           Dim fiText = frm.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).FirstOrDefault(Function(fi) fi.FieldType Is GetType(String) AndAlso fi.Name.Contains("text"))
                                           Texts.Add(If(fiText Is Nothing, frm.Text, CStr(fiText.GetValue(frm))))
                                           ' Setting DialogResult on a modal form ends its
                                           ' ShowDialog with this answer, as a click on the
                                           ' matching button would.
                                           frm.DialogResult = eAnswer
                                       Next
                                   End Sub
            ' The timer starts at construction, so the answerer is created before the form in each
            ' Using. Resources in a Using are disposed in reverse order, so the form goes first
            ' and the answerer stays active until then.
            m_tmr.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing stops the timer, so it cannot answer the dialogs of a later test.
            m_tmr.Dispose()
        End Sub
    End Class

    ''' <summary>A badge activity of a new user, from the outside zone into the building, a minute ago.</summary>
    Friend Shared Function NewActivity(sLastName As String, sBadgeNo As String) As Integer
        ' Each id starts at -1 and is filled by InsertRecord through its last argument. sErr
        ' carries the failure text into the assertion message.
        Dim sErr As String = "", iUserID As Integer = -1, iID As Integer = -1
        Assert.True(InsertRecord(New List(Of String) From {"first_name", "last_name"}, New List(Of Object) From {"Ann", sLastName}, "users", g_sConn, 0, Nothing, Nothing, sErr, True, iUserID), sErr)
        ' user_name is stored as "Last, First", the form that the first test expects in the first
        ' column of the recent-activity grid.
        Dim lstFields As New List(Of String) From {"user_id", "user_name", "badge_no", "entry_granted", "zone_start_id", "zone_end_id", "timestamp"}
        ' The zone ids come from the zones named Outside and Building, which the new database must
        ' already hold. The timestamp is one minute back in UTC.
        Dim lstValues As New List(Of Object) From {iUserID, sLastName & ", Ann", sBadgeNo, True,
            ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Outside'"), ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Building'"), DateTime.UtcNow.AddMinutes(-1)}
        Assert.True(InsertRecord(lstFields, lstValues, "badge_activities", g_sConn, 0, Nothing, Nothing, sErr, True, iID), sErr)
        Return iID
    End Function

    ''' <summary>
    ''' Binds to the C library's tzset, so native code re-reads the local time zone from the TZ
    ''' variable. The call needs a loadable libc.
    ''' </summary>
    <Runtime.InteropServices.DllImport("libc")>
    Friend Shared Sub tzset()
    End Sub

    ''' <summary>
    ''' Covers the recent-activity grid, the zone-filtered grid, and the filtered list view with
    ''' images. It also checks that a filter text matching nobody empties the list, and that no
    ''' dialog appears at any step.
    ''' </summary>
    <Fact>
    Public Sub RecentAndFilteredActivity_ListTheActivityOfTheChosenZoneAndAFilterTextNarrowsIt()
        TreeTests.NewDatabase()
        NewActivity("Recent", "1234")
        ' A reader login two minutes ago comes after the newer badge activity, on a machine five hours behind UTC too.
        Dim sErr As String = ""
        ' Only logged_in_at is set. The assert below shows that this row appears with Login in the
        ' type column.
        Assert.True(InsertRecord(New List(Of String) From {"logged_in_at"}, New List(Of Object) From {DateTime.UtcNow.AddMinutes(-2)}, "reader_activities", g_sConn, 0, Nothing, Nothing, sErr), sErr)
        Using dlg As New DialogAnswerer(DialogResult.OK), frm As New frmMain()
            Dim dgvRecentAct = Member(Of DataGridView)(frm, "dgvRecentAct")
            ' EST5 is a POSIX TZ string: zone EST, five hours behind UTC, with no daylight rule.
            ' tzset applies it before the grid loads.
            Environment.SetEnvironmentVariable("TZ", "EST5")
            tzset()
            Try
                ' Rows are searched from an hour back in local time. Both inserted rows lie within
                ' that hour.
                frm.LoadDataGrid(Nothing, dgvRecentAct, Now.AddHours(-1), "", 100, False)
            Finally
                ' The variable is cleared and tzset is run again in Finally, so a failed load does
                ' not leave later tests in the shifted zone.
                Environment.SetEnvironmentVariable("TZ", Nothing)
                tzset()
            End Try
            ' Checked before the row asserts, so that if an error dialog appeared, its text
            ' explains the failure.
            Assert.True(dlg.Texts.Count = 0, String.Join(" | ", dlg.Texts))
            ' Column 0 holds the user name and column 3 the activity type. Row 0 is the newer
            ' badge activity and row 1 the older login.
            Assert.Equal("Recent, Ann", dgvRecentAct.Rows(0).Cells(0).Value)
            Assert.Equal("Login", dgvRecentAct.Rows(1).Cells(3).Value)

            frm.LoadActivityTreeView()
            ' LoadActivityTreeView fills g_EquipmentTreeNode. The Building node is found by the
            ' start of its text, because the node text may carry more after the name.
            Dim tnBuilding As TreeNode = g_EquipmentTreeNode.Nodes.Cast(Of TreeNode)().Single(Function(tn) tn.Text.StartsWith("Building"))
            ' The one badge activity goes into Building, so the filtered grid for that node holds
            ' one row.
            Run(frm, "FillFilteredActivity", tnBuilding, False, 100, Nothing)
            Assert.True(dlg.Texts.Count = 0, String.Join(" | ", dlg.Texts))
            Assert.Equal(1, RowCount(Member(Of DataGridView)(frm, "dgvFilteredAct")))
            ' With images shown, the same call fills the list view lsvFilteredAct, which then
            ' holds the one activity.
            Member(Of CheckBox)(frm, "chkShowImagesFilteredAct").Checked = True
            Run(frm, "FillFilteredActivity", tnBuilding, False, 100, Nothing)
            Dim lsvFilteredAct = Member(Of ListView)(frm, "lsvFilteredAct")
            Assert.Equal(1, lsvFilteredAct.Items.Count)

            ' A filter text containing an apostrophe matches no activity. The method must report
            ' LL_NO_ACTIVITIES_EXIST and empty the list without raising an error dialog.
            Assert.Equal(LIST_LOAD.LL_NO_ACTIVITIES_EXIST, frm.LoadFilteredActivityListView(tnBuilding, lsvFilteredAct, Member(Of ImageList)(frm, "ilsFilteredAct"), Now.AddHours(-1), "O'Nobody", 100, Nothing))
            Assert.Empty(lsvFilteredAct.Items)
            Assert.True(dlg.Texts.Count = 0, String.Join(" | ", dlg.Texts))
        End Using
    End Sub

    ''' <summary>
    ''' Searches activity history by badge number, reverses one record's direction through the
    ''' context menu, and writes the grid to a CSV file.
    ''' </summary>
    <Fact>
    Public Sub ActivityHistory_SearchesByBadgeReversesARecordsDirectionAndExportsTheGridAsCSV()
        TreeTests.NewDatabase()
        Dim iActivityID As Integer = NewActivity("History", "1234")
        ' The notes value must show in the Reason column as "Warning: Expired".
        ExecuteNonQuery("UPDATE badge_activities SET notes = 'WARN=Expired' WHERE id = " & iActivityID)
        ' A second activity on badge 5678 must not be found by the 1234 search; the single-row
        ' count checks this.
        NewActivity("Other", "5678")
        ' Any dialog is answered with Yes. Only the search step asserts that no dialog appeared.
        Using dlg As New DialogAnswerer(DialogResult.Yes), frm As New frmMain()
            ' Clearing m_bLoadingForm lets handlers act that do nothing while the window is still
            ' loading, as the settings test shows for the menu handler.
            frm.m_bLoadingForm = False
            Member(Of ComboBox)(frm, "cboAHMaxRecords").SelectedIndex = 0
            Member(Of CheckBox)(frm, "chkBadgeNo").Checked = True
            ' A line that is not a badge number is left out of the search.
            Member(Of TextBox)(frm, "txtAHBadge").Text = "1234" & vbCrLf & "12x"
            ' Handlers are run with the form as sender and empty event arguments.
            Run(frm, "btnHistorySearch_Click", frm, EventArgs.Empty)
            Assert.True(dlg.Texts.Count = 0, String.Join(" | ", dlg.Texts))
            Dim dgvActHistory = Member(Of DataGridView)(frm, "dgvActHistory")
            Assert.Equal(1, RowCount(dgvActHistory))
            ' Column names are built from the NCZone setting, so "Start " plus its current value
            ' names the start-zone column.
            Assert.Equal("Outside", dgvActHistory.Rows(0).Cells("Start " & g_Settings.NCZone).Value)
            Assert.Equal("Warning: Expired", dgvActHistory.Rows(0).Cells("Reason").Value)

            ' An administrator with every right is built from a one-row literal query, and the
            ' flip runs under that login. ClearLogin in Finally leaves later tests logged out.
            LoggedInUser.SetLogin(New LoggedInUserRoleData(GetDataRowsBySQL("SELECT 1 AS id, 'admin' AS username, '' AS first_name, '' AS last_name, -1 AS user_id, 'Administrator' AS role_name, 1 AS is_admin, " &
                "1 AS can_enter_exit_users, 1 AS can_login_workforce, 1 AS can_edit_records, 1 AS can_view_records, NULL AS pw_creation_date")(0)))
            Try
                ' The menu acts on the row index held in m_iSelectedRowIndex. It is set here to
                ' the first and only row, as a right-click would set it.
                GetType(frmMain).GetField("m_iSelectedRowIndex", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, 0)
                Run(frm, "contextMenuItemFlipDirection_Click", frm, EventArgs.Empty)
            Finally
                LoggedInUser.ClearLogin()
            End Try
            ' The record went from Outside to Building, so after the flip its start zone is
            ' Building. The grid shows the change without a new search.
            Assert.Equal("Building", ExecuteScalarQuery("SELECT z.name FROM badge_activities ba JOIN zones z ON z.id = ba.zone_start_id WHERE ba.id = " & iActivityID))
            Assert.Equal("Building", dgvActHistory.Rows(0).Cells("Start " & g_Settings.NCZone).Value)

            ' Expects a header line of quoted column titles and one quoted line per data row. Two
            ' lines means the grid's new-row placeholder is not written.
            Dim sFile As String = IO.Path.Combine(g_sGlobalINIFolder, "activity.csv")
            ExportGridDataToCSV(sFile, dgvActHistory)
            Dim asLines As String() = IO.File.ReadAllLines(sFile)
            Assert.Equal(2, asLines.Length)
            Assert.Contains("""Badge #""", asLines(0))
            Assert.Contains("""1234""", asLines(1))
            ' The activity's id, quoted, is not among the exported values on the data line.
            Assert.DoesNotContain("""" & iActivityID & """", asLines(1))
        End Using
    End Sub

    ''' <summary>
    ''' Pages through the server log newest first, and filters it by a local date range while the
    ''' process is five hours behind UTC. It then checks that a search text with an apostrophe shows
    ''' the no-results label and no dialog.
    ''' </summary>
    <Fact>
    Public Sub ServerLog_ShowsTheNewestEntriesPageByPageAndASearchWithAQuoteFindsNothing()
        TreeTests.NewDatabase()
        Using dlg As New DialogAnswerer(DialogResult.OK), frm As New frmMain()
            ' The window is shown behind the start-up and its licence check, which the tests do not pass.
            RemoveHandler frm.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), frm, "frmMain_Load"), EventHandler)
            ' Showing the form creates its handle and lays out the grid, whose height sets the
            ' page size.
            frm.Show()
            frm.m_bLoadingForm = False
            ' Set as if the database held an administrator user.
            GetType(frmMain).GetField("m_bDBContainsAdminUser", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, True)
            Dim tabServerActivity = Member(Of TabPage)(frm, "tabServerActivity")
            Member(Of TabControl)(frm, "tcMainTabs").SelectedTab = tabServerActivity
            ' The Selecting handler is run for the server-activity tab, with the tab at index 0
            ' and no cancel.
            Run(frm, "tcMainTabs_Selecting", frm, New TabControlCancelEventArgs(tabServerActivity, 0, False, TabControlAction.Selecting))
            ' A page holds as many entries as the grid's height gives; the entries fill two pages and five more.
            Dim iPageSize As Integer = CInt(GetType(frmMain).GetField("m_iPageSize", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm))
            ' For example, a page size of 20 gives 45 entries, "entry 1" to "entry 45", each one
            ' second after the previous one, starting an hour back in UTC.
            Dim iCount As Integer = 2 * iPageSize + 5, sErr As String = "", dStart As DateTime = DateTime.UtcNow.AddHours(-1)
            For i As Integer = 1 To iCount
                Assert.True(InsertRecord(New List(Of String) From {"source", "type", "created_at", "data"}, New List(Of Object) From {0, 0, dStart.AddSeconds(i), "entry " & i}, "server_logs", g_sConn, 0, Nothing, Nothing, sErr), sErr)
            Next
            Run(frm, "btnSearchGo_Click", frm, EventArgs.Empty)
            Dim dgvServerLog = Member(Of DataGridView)(frm, "dgvServerLog")
            ' Newest first, so the first page starts with the last entry and holds a full page.
            Assert.Equal("entry " & iCount, CType(dgvServerLog.Rows(0).DataBoundItem, DataRowView)("Data"))
            Assert.Equal(iPageSize, RowCount(dgvServerLog))
            Run(frm, "BindingNavigatorMoveNextItem_Click", frm, EventArgs.Empty)
            ' The second page starts one page further down. With 20 per page and 45 entries, it
            ' starts at entry 25, which is iPageSize + 5.
            Assert.Equal("entry " & (iPageSize + 5), CType(dgvServerLog.Rows(0).DataBoundItem, DataRowView)("Data"))
            Run(frm, "BindingNavigatorMoveNextItem_Click", frm, EventArgs.Empty)
            ' The third page holds the five oldest entries, starting with entry 5 because the
            ' order is descending.
            Assert.Equal(5, RowCount(dgvServerLog))
            Assert.Equal("entry 5", CType(dgvServerLog.Rows(0).DataBoundItem, DataRowView)("Data"))

            ' On a machine five hours behind UTC, a local range around the entries (stored in UTC) finds them.
            Environment.SetEnvironmentVariable("TZ", "Etc/GMT+5")
            TimeZoneInfo.ClearCachedData()
            Try
                ' The local range from 90 to 30 minutes back covers the entries, which start just
                ' after one hour back.
                Member(Of DateTimePicker)(frm, "dtpLogDateStart").Value = Now.AddMinutes(-90)
                Member(Of DateTimePicker)(frm, "dtpLogDateEnd").Value = Now.AddMinutes(-30)
                Member(Of CheckBox)(frm, "chkLogStartDate").Checked = True
                Member(Of CheckBox)(frm, "chkLogEndDate").Checked = True
                ' Moving to the first page runs the query again with both date bounds checked.
                Run(frm, "BindingNavigatorMoveFirstItem_Click", frm, EventArgs.Empty)
                Assert.False(Member(Of Label)(frm, "lblNoResults").Visible)
                Assert.Equal("entry " & iCount, CType(dgvServerLog.Rows(0).DataBoundItem, DataRowView)("Data"))
            Finally
                ' The checkboxes are cleared in Finally, so the quote search below is not limited
                ' by dates.
                Member(Of CheckBox)(frm, "chkLogStartDate").Checked = False
                Member(Of CheckBox)(frm, "chkLogEndDate").Checked = False
                Environment.SetEnvironmentVariable("TZ", Nothing)
                TimeZoneInfo.ClearCachedData()
            End Try

            ' The apostrophe must be handled inside the query. The result is the no-results label
            ' rather than an error dialog, which the final count checks.
            Member(Of TextBox)(frm, "txtSearch").Text = "it's"
            Run(frm, "btnSearchGo_Click", frm, EventArgs.Empty)
            Assert.True(Member(Of Label)(frm, "lblNoResults").Visible)
            Assert.True(dlg.Texts.Count = 0, String.Join(" | ", dlg.Texts))
        End Using
    End Sub

End Class
