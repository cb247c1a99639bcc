' Handles the main window's menu, tab, timer, grid, tree and filter events, mostly by reading
' control state, saving choices to My.Settings and calling refresh routines of frmMain such as
' UpdateDisplay, FillFilteredActivity and LoadActivityTreeView. Tab selection is the central path:
' tcMainTabs_Selecting keeps the user on the edit tab until an administrator exists, then builds
' each docked child form the first time its tab is chosen and keeps it in a global for reuse. Many
' handlers share m_bLoadingForm as a guard, so values set by code are not saved back or treated as
' user input. Right-click handlers on the activity grid, list and zone tree store the clicked row,
' user or zone in fields that the context menu items read afterwards.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Diagnostics.Eventing
Imports System.Security.Cryptography
Imports XPressEntryAPIServiceInterface
Imports XPressEntryForms
Imports XPressEntryServer.modXpressEntry
Imports XPressReportsBackend
Imports Newtonsoft.Json
Imports System.Configuration.ConfigurationSettings
Imports Microsoft.Diagnostics.Runtime
Imports Ralvaria.DatabaseSync
Imports XPressEntryServer.modXPEFormHelpers
Imports Ralvaria.Forms
Imports XPressEntryForms.modExplorer
Imports XPressEntry.cXPressEntryUserHistory
Imports System.Threading.Thread
Imports Ralvaria.Email
Imports System.Diagnostics.Eventing.Reader
Imports System.Runtime.InteropServices
Imports Ralvaria.Utilities
Imports Ralvaria.Forms.frmInputBox
Imports XPressEntry.cXPressEntryQuestionnaireResponse
Imports XPressEntry
Imports XPressEntryForms.cXPressEntryDashboard
Imports XPressEntryForms.cXPressEntryMuster
Imports System.Threading


Partial Public Class frmMain
    Inherits frmRTLBase

#Region "Tabs related to Add/Edit/Delete/Import"

    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Non-admins are blocked only when the RequireAdminToAddEdit setting is on.
        ' GiveOptionToLogin lets the user log in, so IsAdmin is checked a second time against
        ' whoever is logged in afterwards.
        If g_Settings.RequireAdminToAddEdit = True AndAlso Not XPressEntry.modLoggedInUser.LoggedInUser.IsAdmin Then
            GiveOptionToLogin(GetLocalizedResource("frmMain_10202_Only_administrators_can_edit_Settings"))
            If Not XPressEntry.modLoggedInUser.LoggedInUser.IsAdmin Then Exit Sub
        End If
        frmSettings1.Show()
        frmSettings1.BringToFront()
    End Sub

    Private Sub ManualEnterExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same two-step check as Settings: offer a login, then re-test CanEnterExit on the user
        ' who may now be logged in.
        If Not XPressEntry.modLoggedInUser.LoggedInUser.CanEnterExit Then
            GiveOptionToLogin(GetLocalizedResource("frmMain_10213_Only_administrators_can_Manually_EnterExit_Users"))
            If Not XPressEntry.modLoggedInUser.LoggedInUser.CanEnterExit Then Exit Sub
        End If
        frmManualEnterExit.Show()
        frmManualEnterExit.BringToFront()
    End Sub

    Private Sub IndexToolStripMenuItem_Click(sender As Object, e As EventArgs)
        System.Diagnostics.Process.Start("https://ralvaria.com/documentation/xpressentry/server/")
    End Sub

    Private Sub ManwayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' While the form is loading, the checked state is being restored from settings, so it must
        ' not be written back or acted on.
        If m_bLoadingForm Then Exit Sub
        My.Settings._ZonesDoorsHidden = HideManwayToolStripMenuItem.Checked
        My.Settings.Save()
        SplConMain.Panel1Collapsed = HideManwayToolStripMenuItem.Checked
    End Sub

    Private Sub OccupancyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_bLoadingForm Then Exit Sub
        My.Settings._ActivityHidden = HideOccupancyToolStripMenuItem.Checked
        My.Settings.Save()
        SplConMainFilterAndActivity.Panel1Collapsed = HideOccupancyToolStripMenuItem.Checked
        tslblOccupancy.Visible = Not HideOccupancyToolStripMenuItem.Checked
    End Sub

    Private Sub AddHandheldWizardToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' A closed modeless form is disposed, so the wizard is rebuilt when the global is empty or
        ' already disposed; otherwise the open instance is brought forward.
        If g_frmHandheldSetupWizard Is Nothing OrElse g_frmHandheldSetupWizard.IsDisposed Then g_frmHandheldSetupWizard = New frmHandheldSetupWizard
        g_frmHandheldSetupWizard.Show()
        g_frmHandheldSetupWizard.BringToFront()
    End Sub

    Private Sub tscboLanguage_SelectedIndexChanged(sender As Object, e As EventArgs)
        If m_bLoadingForm Then Return
        Dim item As ItemWithID = CType(tscboLanguage.SelectedItem, ItemWithID)

        ' A null selection leaves the saved culture unchanged.
        If item Is Nothing Then Return

        My.Settings.SelectedAppCulture = item.ID
        My.Settings.Save()

        If MsgBox(GetLocalizedResource("frmMain_17115_This_setting_will_take_effect_after_you_restart_the_application_Restart_now"), vbYesNo) = MsgBoxResult.Yes Then
            ' The flag is set before the restart is scheduled, so it is already in place when the
            ' form closes.
            m_bOverrideExitMsgBox = True
            ' Restart super quick
            Dim NewTimer As New System.Threading.Timer(Sub()
                                                           RestartApplication()
                                                       End Sub, Nothing, 200, -1)

        End If
    End Sub

    Private Sub RestartApplication()

        Application.Restart()

    End Sub

    Private Sub tsReaderStatuses_Click(sender As Object, e As EventArgs)
        XPE_ShowfrmReaderStatus()
    End Sub

    Private Sub mnuMuster_Click(sender As Object, e As EventArgs)
        tcMainTabs.SelectedTab = tabMuster
    End Sub

    Private Sub mnuEntryExit_Click(sender As Object, e As EventArgs)
        tcMainTabs.SelectedTab = tabMain
    End Sub

    Private Sub CheckHandheldDatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmCheckHandheldDatabase.Show()
    End Sub

    Private Sub TestWiegandToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strTest As String = "0x1A"

        Dim defaultText As String = "Enter Hex"
        Dim bPasteOption As Boolean = False
        Dim bCopyOption As String = " "
        Dim pasteString As String = ""
        Dim result As DialogResult = DialogResult.OK

        ' strTest is "0x" and the bit count 26 in hex, the form that cWiegandBadgeInput reads; the
        ' typed card bits are appended to it before it is parsed, so the input needs no prefix.
        Dim strReply As String = strTest & frmInputBox.ShowInputForm(defaultText, bPasteOption, bCopyOption, pasteString, result, 312, 127, 0, 8)

        ' The combined hex string is decoded as a 26-bit badge and the decoded result is shown as
        ' text.
        MessageBox.Show(New cWiegandBadgeInput(cWiegandBadgeInput.DATA_SOURCE.OTHER, strReply, 26, 0, g_aWF).ToString)

    End Sub
#End Region

#Region "tcMainTabs"

    Private Sub tcMainTabs_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs)
        ' Until an admin user exists, every tab switch shows the warning and, if the add/edit form
        ' exists, presets its role to Admin.
        If Not m_bDBContainsAdminUser And Not m_bLoadingForm Then
            MsgBox(GetLocalizedResource("frmMain_1623_Before_using_the_program_an_Administrator_must_be_added"))
            If g_frmAddEditInfo IsNot Nothing Then g_frmAddEditInfo.SetRoleToAdmin()
            ' During Selecting, SelectedTab already reports the tab being switched to, and
            ' cancelling returns to the previous tab, so only the edit tab can be reached until an
            ' admin is added.
            If tcMainTabs.SelectedTab IsNot tabEdit Then e.Cancel = True
            Return
        End If

        ShowSituationalMenuItems()

        If tcMainTabs.SelectedTab Is tabMain Then
            UpdateDisplay(False)
        ElseIf tcMainTabs.SelectedTab Is tabMuster Then
            ' Each docked form below is built the first time its tab is chosen, stored in a global
            ' and reused on later visits.
            If g_frmMuster Is Nothing Then
                Dim sErrorMsg As String = ""
                ' The muster and add/edit forms need the server's reader ID; any error text from
                ' FindOrCreateServerReader is handed to the form's constructor.
                Dim iServerReaderId As Integer = FindOrCreateServerReader(Nothing, Nothing, sErrorMsg)
                g_frmMuster = New frmMuster(g_cXPEAPIServiceClient, g_Settings.AllVariables, iServerReaderId, sErrorMsg, Me, g_UDFs, My.Settings)
                g_frmMuster.Show(DockPanelMuster, WeifenLuo.WinFormsUI.Docking.DockState.Document)
            End If
        ElseIf tcMainTabs.SelectedTab Is tabEvents Then
            If g_frmEvents Is Nothing Then
                g_frmEvents = New frmEvents(g_cXPEAPIServiceClient, g_Settings.AllVariables)
                g_frmEvents.Show(DockPanelEvents, WeifenLuo.WinFormsUI.Docking.DockState.Document)
            End If
        ElseIf tcMainTabs.SelectedTab Is tabQuestionnaire Then
            If g_frmQuestionnaire Is Nothing Then
                g_frmQuestionnaire = New frmQuestionnaire(g_cXPEAPIServiceClient, g_Settings.AllVariables)
                g_frmQuestionnaire.Show(DockPanelQuestionnaire, WeifenLuo.WinFormsUI.Docking.DockState.Document)
            End If
        ElseIf tcMainTabs.SelectedTab Is tabAlarms Then
            If g_frmAlarms Is Nothing Then
                g_frmAlarms = New frmAlarms(g_cXPEAPIServiceClient, g_Settings.AllVariables, Me)
                g_frmAlarms.Show(DockPanelAlarms, WeifenLuo.WinFormsUI.Docking.DockState.Document)
            End If
        ElseIf tcMainTabs.SelectedTab Is tabEdit Then
            If g_frmAddEditInfo Is Nothing Then
                Dim sErrorMsg As String = ""
                Dim iServerReaderId As Integer = FindOrCreateServerReader(Nothing, Nothing, sErrorMsg)
                g_frmAddEditInfo = New frmAddEditInfo(g_cXPEAPIServiceClient, g_Settings.AllVariables, iServerReaderId, sErrorMsg, Me, g_UDFs, My.Settings)
                ' The handler is attached only when the form is created, so it is never attached
                ' twice.
                AddHandler g_frmAddEditInfo.CloseError, AddressOf AcknowledgeErrorMsg
                g_frmAddEditInfo.Show(DockPanelAddEdit, WeifenLuo.WinFormsUI.Docking.DockState.Document)
            End If
        ElseIf tcMainTabs.SelectedTab Is tabMessages Then
            ' Unlike the docked tabs, the messages tab reloads its readers and files on every
            ' visit.
            LoadMessagesTab()
            FillComboBoxFromDB(clbMessageReaders, "SELECT name, id FROM readers WHERE deleted_at IS NULL and guid IS NOT NULL AND guid <> '' ORDER BY name ASC", "", False, -1, True, "name", Nothing, Nothing, False, False, "DO_NOT_INCLUDE", "DO_NOT_INCLUDE")
            FillMessagesFileCombo()
            ' The "All Handhelds" entry with ID -1 is inserted after the database fill, so it
            ' always sits first in the list.
            clbMessageReaders.Items.Insert(0, New ItemWithID(GetLocalizedResource("frmMain_1685_All_Handhelds"), -1))
            ' The message type list is built once; enum values whose names end in "ACK" are
            ' skipped, so only the non-ACK values can be chosen.
            If cboMessageType.Items.Count = 0 Then
                cboMessageType.Items.Clear()
                For Each t As XPE_CONTROL_MESSAGES In [Enum].GetValues(GetType(XPE_CONTROL_MESSAGES))
                    If Not t.ToString.EndsWith("ACK") Then cboMessageType.Items.Add(New ItemWithID(ConvertMessageTypeToString(t), t))
                Next
            End If
        ElseIf tcMainTabs.SelectedTab Is tabServerActivity Then
            ' The flag is raised around the checkbox assignments, so handlers guarded by
            ' m_bLoadingForm ignore these changes made by code.
            m_bLoadingForm = True
            chkLogStartDate.Checked = My.Settings.ServerLogStartDateEnabled
            chkLogEndDate.Checked = My.Settings.ServerLogEndDateEnabled
            m_bLoadingForm = False
            RefreshServerLog()
            dgvServerLog.ClearSelection()
        ElseIf tcMainTabs.SelectedTab Is tabActivityHistory Then
            If m_bLoadingForm Then Return
            ResetAHControls()
            ' m_sEmpIDToViewHistoryOf preselects a user for this one visit. The loop keeps the
            ' last matching index; with no match, -1 clears the combo selection. The ID is then
            ' emptied so the next visit starts unfiltered.
            If m_sEmpIDToViewHistoryOf <> "" Then
                chkUser.Checked = True
                Dim iUserIndex As Integer = -1
                For i As Integer = 0 To cboAHUsers.Items.Count - 1
                    If CType(cboAHUsers.Items(i), ItemWithID).ID = m_sEmpIDToViewHistoryOf Then iUserIndex = i
                Next
                cboAHUsers.SelectedIndex = iUserIndex
                m_sEmpIDToViewHistoryOf = ""
            End If

            SearchActivityHistory()
        End If
    End Sub

#End Region

#Region "Main Screen - Update Activity"
    Private Sub tmrCheckin_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tmrUpdateDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Static locals keep their values between ticks. LastLicenseCheck starts at the first
        ' tick, so the first license check happens at least 60 minutes later.
        Static TotalLicenseDelay As New TimeSpan(0, 60, 0)
        Static LastLicenseCheck As Date = Now

        ' The timer is off while the refresh runs, so no tick is handled during it.
        tmrUpdateDisplay.Enabled = False
        If lblActivityQueueCount.Text = "0" Then
            'only update display if there is nothing to sync to the server
            UpdateDisplay(False)
        End If
        tmrUpdateDisplay.Enabled = True

        ' Runs at most once per 60-minute span. With no valid license, the message box is shown
        ' and End then ends the process at once.
        If (Now - LastLicenseCheck > TotalLicenseDelay) Then 'check to make sure that a false license is not being passed to XPressEntry
            LastLicenseCheck = Now
            If Not g_bLicenseValid Then
                frmMsgBox.MessageBox(GetLocalizedResource("frmMain_822_This_is_an_unregistered_version_of_XPressEntry") & vbNewLine & vbNewLine &
                                GetLocalizedResource("frmMain_1795_Thank_you_for_evaluating_our_product") & vbNewLine,
                               MsgBoxStyle.OkOnly, 25, Nothing, Nothing, Nothing, Nothing, 10)
                End
            End If
        End If
    End Sub

    Private Sub ShowAttachmentsForActivity(ByVal iActivityID As Integer)

        frmShowAttachments.ShowAttachmentsForActivity(iActivityID)
    End Sub

    Private Sub dgvActHistory_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Clicks on header cells arrive with index -1 and are ignored.
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then Return
        ' The attachments column is found by its localized header text. A count greater than zero
        ' opens that activity's attachments, keyed by the row's ID cell.
        If dgvActHistory.Columns.Contains(GetLocalizedResource("frmMain_1845_Attachments")) Then
            If e.ColumnIndex = dgvActHistory.Columns(GetLocalizedResource("frmMain_1845_Attachments")).Index Then
                If dgvActHistory.Rows(e.RowIndex).Cells(e.ColumnIndex).Value > 0 Then
                    ShowAttachmentsForActivity(dgvActHistory.Rows(e.RowIndex).Cells("ID").Value)
                End If
            End If
        End If
    End Sub

    Private Sub dgvActHistory_MouseWheel(sender As Object, e As MouseEventArgs)
        ' Giving the grid focus lets the wheel scroll it.
        dgvActHistory.Focus()
    End Sub

    Private Sub dgvRecentAct_SortCompare(sender As Object, e As System.Windows.Forms.DataGridViewSortCompareEventArgs)

    End Sub

    Private Sub dgvRecentAct_DataSourceChanged(sender As Object, e As EventArgs)
        Dim dt As DataTable
        Dim bHasDoors As Boolean

        Try
            ' Any exception here, including a data source that is not a DataTable or has no "door"
            ' column, is swallowed.
            dt = DirectCast(dgvRecentAct.DataSource, DataTable)
            bHasDoors = False
            For Each dr As DataRow In dt.Rows
                ' A door counts as present only when the value is neither DBNull nor an empty
                ' string.
                If Not (dr.Item("door") Is DBNull.Value OrElse dr.Item("door") = "") Then
                    bHasDoors = True
                    Exit For
                End If
            Next
            'No longer hide the door column in the recent tab if every door is null

        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvFilteredAct_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim hitTest = dgvFilteredAct.HitTest(e.X, e.Y)
            If hitTest.ColumnIndex <> -1 AndAlso hitTest.RowIndex <> -1 Then
                ' The exit menu opens only on a right-click inside a cell of a row that is already
                ' selected, and only while the filter view combo is visible.
                If e.Button = MouseButtons.Right AndAlso cboFilterView.Visible AndAlso dgvFilteredAct.Rows(hitTest.RowIndex).Selected Then
                    Dim iCol As Integer = dgvFilteredAct.CurrentCell.ColumnIndex 'I think this fixes the exiting exception
                    Dim p As New Point(e.X, e.Y)
                    ' These fields pass the click's context to the exit-user menu handlers: the
                    ' menu item is hidden unless the view index is 0, and the user ID is read from
                    ' the ninth cell (index 8).
                    m_bHideExitUser = (cboFilterView.SelectedIndex <> 0)
                    m_iSelectedRowIndex = hitTest.RowIndex
                    m_iSelectedUserID = dgvFilteredAct.Rows(hitTest.RowIndex).Cells(8).Value
                    ContextMenuStripExitUser.Show(dgvFilteredAct, p)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lsvFilteredAct_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = MouseButtons.Right Then
                Dim hitTest = lsvFilteredAct.GetItemAt(e.X, e.Y)
                ' The menu opens only when the clicked item matches the first selected item. Any
                ' exception from the lookup is swallowed by the Catch, so no menu appears.
                If cboFilterView.Visible AndAlso hitTest.Text = lsvFilteredAct.SelectedItems(0).Text Then
                    Dim p As New Point(e.X, e.Y)
                    m_bHideExitUser = (cboFilterView.SelectedIndex <> 0)
                    m_iSelectedRowIndex = hitTest.Index
                    ' In this list view, the item's Tag holds the user ID.
                    m_iSelectedUserID = hitTest.Tag
                    ContextMenuStripExitUser.Show(lsvFilteredAct, p)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboFilterView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Changes made by code while fields are being filled or the form is loading do nothing
        ' here.
        If m_bFillingFields Or m_bLoadingForm Then Exit Sub
        ' Index 0 of the view combo is passed as True and any other index as False; the choice is
        ' then saved.
        FillFilteredActivity(FindHighlightedMainNode, (cboFilterView.SelectedIndex = 0), My.Settings._filter_activity_max_records, Nothing)
        UpdateDisplay(True)
        My.Settings._display_filter_activity = cboFilterView.SelectedIndex
        My.Settings.Save()
    End Sub
#End Region

#Region "Main Screen Tree View Actions"
    Private Sub ShowFilteredResultsOfChosenNode(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' Every node is reset to window colors before the selected one is highlighted, so only one
        ' node stands out.
        ChangeNodesColor(g_EquipmentTreeNode, Color.FromKnownColor(KnownColor.Window), Color.FromKnownColor(KnownColor.WindowText))
        trvZonesDoors.SelectedNode.BackColor = Color.FromKnownColor(KnownColor.MenuHighlight)
        trvZonesDoors.SelectedNode.ForeColor = Color.White

        'When the tree view is reloaded and the selected node is set it causes this code to run.  When this happens it starts a race condition in set fill filtered activity.  This prevents that
        If Not m_bReloadingTreeView Then
            If trvZonesDoors.SelectedNode.ImageIndex = TREEVIEW_NODE.ZONE Then
                ' Zones are always shown with view index 0. Setting the index raises
                ' cboFilterView_SelectedIndexChanged, which does the refill, so this handler exits
                ' to avoid filling twice.
                If cboFilterView.SelectedIndex <> 0 Then
                    cboFilterView.SelectedIndex = 0
                    Exit Sub
                End If
                FillFilteredActivity(trvZonesDoors.SelectedNode, (cboFilterView.SelectedIndex = 0), My.Settings._filter_activity_max_records, Nothing)
            Else
                ' Nodes other than zones are always filled with False, whatever the view combo
                ' shows.
                FillFilteredActivity(trvZonesDoors.SelectedNode, False, My.Settings._filter_activity_max_records, Nothing)
            End If
        End If
    End Sub

    Private Sub trvZonesDoors_GotFocus(sender As Object, e As EventArgs)
        btnRefreshTreeView.Show()
    End Sub
    Private Sub trvZonesDoors_LostFocus(sender As Object, e As EventArgs)
        ' If focus moved to the refresh button, it stays visible so its click can land.
        If btnRefreshTreeView.Focused Then Return
        btnRefreshTreeView.Hide()
    End Sub

    Private Sub trvZonesDoors_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            Dim TreeNode As TreeNode = trvZonesDoors.GetNodeAt(e.X, e.Y)
            If TreeNode Is Nothing Then Return
            If TreeNode.ImageIndex = TREEVIEW_NODE.ZONE Then
                ' The zone ID comes from the node's Tag; Val gives 0 for a non-numeric tag.
                Dim iZoneId As Integer = Val(TreeNode.Tag)
                Dim bIsMusteringZone = GetFieldFromID(iZoneId, "zones", "is_muster_point", CStr(False), Nothing, Nothing, "id", "", True)
                'Remove send all occupants outside for muster zones
                If bIsMusteringZone Then Return
                ' The zone ID is stored for mnuSendAllOutside_Click, which runs after the menu
                ' item is chosen.
                m_iClickedTrvZoneID = iZoneId
                Dim p As New Point(e.X, e.Y)
                cmnuTrvZones.Show(trvZonesDoors, p)
            End If
        End If
    End Sub

    Private Sub mnuSendAllOutside_Click(sender As Object, e As EventArgs)
        ' Only Yes continues; No and Cancel leave occupancy unchanged.
        If MsgBox(GetLocalizedResource("frmMain_2018_Send_all_occupants_of_this_zone_outside"), vbYesNoCancel) = MsgBoxResult.Yes Then
            GetIDFromField("1", "zones", "zone_outside", -1, False, Nothing, Nothing, False)
            ' Every occupant whose current zone is the clicked zone is moved to the first zone
            ' flagged zone_outside, and the zone, last-seen and updated timestamps are set to now.
            Dim sSQL As String = "UPDATE user_occupancy SET current_zone_id = (SELECT TOP 1 id from zones where zone_outside <> 0) ,current_zone_timestamp=NOW(),last_seen_timestamp=NOW(), updated_at=NOW() " & _
                                    " WHERE current_zone_id = " & m_iClickedTrvZoneID
            Dim sErrorMsg As String = ""
            ExecuteNonQuery(sSQL, sErrorMsg, Nothing, Nothing, 0)
            UpdateDisplay(False)
        End If
    End Sub


    Private Sub btnFilteredSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The button toggles the panel. Closing it this way makes the same call as the Save
        ' button.
        If grbFilteredSettings.Visible Then
            grbFilteredActivityLostFocus(True, True)
        Else
            ' Each time the panel opens, its controls are refilled from saved settings, so edits
            ' that were cancelled earlier are not shown.
            cboFilteredTimeFilter.SelectedIndex = My.Settings._filter_activity_time_constant
            txtFilteredMaxRecords.Text = My.Settings._filter_activity_max_records.ToString
            chkShowImagesFilteredAct.Checked = My.Settings._display_filtered_activity_images
            grbFilteredSettings.BringToFront()
            grbFilteredSettings.Visible = True
        End If
    End Sub
    Private Sub btnFilteredSettingsSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        grbFilteredActivityLostFocus(True, True)
    End Sub
    Private Sub btnFilteredSettingsCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Cancel passes False for both arguments; Save and the toggle pass True for both.
        grbFilteredActivityLostFocus(False, False)
    End Sub

    Private Sub txtFilteredMaxRecords_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only non-numeric text is replaced with 200; any value IsNumeric accepts is left as
        ' typed.
        If Not IsNumeric(txtFilteredMaxRecords.Text) Then txtFilteredMaxRecords.Text = "200"
    End Sub


    Private Sub btnRecentSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If grbRecentSettings.Visible Then
            ' Closing the recent-settings panel with its toggle makes the same call as Cancel, not
            ' Save.
            grbRecentFilterLostFocus(False)
        Else
            cboRecentFilterTime.SelectedIndex = My.Settings._recent_activity_time_constant
            txtRecentMaxRecords.Text = My.Settings._recent_activity_max_records.ToString
            chkShowImagesRecentAct.Checked = My.Settings._display_recent_activity_images
            grbRecentSettings.Visible = True
            grbRecentSettings.BringToFront()
        End If
    End Sub
    Private Sub btnRecentFilterSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        grbRecentFilterLostFocus(True)
    End Sub
    Private Sub btnRecentFilterCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        grbRecentFilterLostFocus(False)
    End Sub

    Private Sub txtRecentMaxRecords_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsNumeric(txtRecentMaxRecords.Text) Then txtRecentMaxRecords.Text = "200"
    End Sub

    Private Sub btnRefreshTreeView_Click(sender As Object, e As EventArgs)
        LoadActivityTreeView()
        ' The button is hidden again once the tree has been reloaded; it reappears when the tree
        ' gets focus.
        btnRefreshTreeView.Hide()
    End Sub

#End Region

#Region "Filter Handling"
    Private Sub btnFilterClear_Click(sender As Object, e As EventArgs)
        ' Clearing the filter also rebuilds the tree view so it shows all nodes again.
        TurnFilterOff()
        LoadActivityTreeView()
    End Sub
    Private Sub btnFilterOn_Click(sender As Object, e As EventArgs)
        TurnFilterOn()
    End Sub
    Private Sub txtFilterText_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = ChrW(Keys.Enter) Then
            TurnFilterOn()
            ' Marking the key handled stops the text box's default handling of Enter.
            e.Handled = True
        End If
    End Sub

    Private Sub lblFilterOn_MouseClick(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            Dim p As New Point
            p.X = e.X
            p.Y = e.Y
            ' The menu opens at the click point relative to the label that raised the event.
            cmsFilterOff.Show(sender, p)
        End If
    End Sub

    Private Sub contextMenuItemClearFilter_Click(sender As Object, e As EventArgs)
        ' Unlike btnFilterClear_Click, this turns the filter off without reloading the tree view.
        TurnFilterOff()
    End Sub

#End Region

#Region "grbEntryExitActivity"
    Private Sub btnRefreshEntryExit_Click(sender As Object, e As EventArgs)
        ' Refresh reuses the panel-closing routine: False for the first argument, True for the
        ' second.
        grbFilteredActivityLostFocus(False, True)
    End Sub
    Private Sub btnExitEntryActivityRefresh_Click(sender As Object, e As EventArgs)
        ' Refresh makes the same call as the recent-settings Save button.
        grbRecentFilterLostFocus(True)
    End Sub
    Private Sub btnPrintLastMusterReport_Click(sender As Object, e As EventArgs)

    End Sub
#End Region

End Class
