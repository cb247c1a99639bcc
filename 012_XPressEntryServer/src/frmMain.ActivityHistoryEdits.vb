' Backs the activity history tab of the main server form: context menu actions that restore a
' deleted badge activity, reverse its travel direction or manually exit a user, plus CSV export,
' column visibility, row colouring and the filter panels. Restore and flip both write to
' badge_activities by SQL, pass the edited record and any paired record to
' ProcessBadgeActivityPairing, then refresh zone occupancies and the grid. The actions use the
' shared fields m_iSelectedRowIndex and m_iSelectedUserID, so these must point at the intended
' grid row and user before a handler runs. Filter lists are loaded only for the filters whose
' checkbox is ticked, and ResetAHControls returns every filter to unticked, disabled and
' collapsed.
Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntry
Imports System.Data.SQLite
Imports System.Data.Common
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Utilities
Imports Ralvaria.Email
Imports XPressEntryServer.modPrintReports
Imports XPressReportsBackend.XPressReportsBackend
Imports XPressEntryAPIServiceInterface.modAPIInterface
Imports XPressBadge.modXpressBadge
Imports System.Media
Imports Ralvaria.Forms
Imports Ralvaria.DatabaseSync
Imports System.Drawing.Printing
Imports System.Drawing
Imports XPressReports.CardDataModel
Imports XPressReports
Imports ScheduleTimer
Imports XPressEntryServer.ReportModel
Imports Ralvaria.Encryption
Imports Ralvaria.Certificates
Imports XPressBadge.Controls.ucModelSelect
Imports XPressEntryAPIServiceInterface
Imports Ralvaria.ScheduleTimer
Imports XPressEntryForms.frmAdvancedQuery

Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase

    ''' <summary>
    ''' Filter view selector; in the flip handler, its index 0 is one input to the refresh call
    ''' after the grid is updated.
    ''' </summary>
    Friend WithEvents cboFilterView As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Container whose child controls are stretched to its width by FlowLayoutPanel2_Resize.
    ''' </summary>
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel

#Region "Activity History"


    ''' <summary>
    ''' Undeletes the badge activity in the selected grid row, re-runs pairing for it and for its
    ''' paired record, then refreshes occupancy and the search results.
    ''' </summary>
    Private Sub contextMenuItemRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Get the Badge_Activity ID from the datagridview

        If Not LoggedInUser.IsAdmin Then
            ' The login prompt may change LoggedInUser, so the admin check is repeated after it
            ' and the handler stops if the user is still not an administrator.
            GiveOptionToLogin(GetLocalizedResource("frmMain_8792_Only_administrators_can_delete_activity_records"))
            If Not LoggedInUser.IsAdmin Then Exit Sub
        End If

        If MsgBox(GetLocalizedResource("frmMain_8855_This_should_only_be_used_to_correct_a_SafetyAttendant_error_Are_you_sure_you_would_like_to_restore_this_activity_record"), MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
            Dim sSQL As String = ""
            ' Val turns a non-numeric or empty ID cell into 0, which then fails the lookup below
            ' and shows the not-found message.
            Dim iActivityID As Integer = Val(dgvActHistory.Item("ID", m_iSelectedRowIndex).Value)

            Dim drs As DataRowCollection = Nothing
            Try
                ' The row is read before the UPDATE, so drs is the record as it stood while still
                ' deleted; only its zone, user, grant and pairing columns are used afterwards.
                drs = GetDataRowsBySQL("SELECT * from badge_activities where id = " & iActivityID)
                If drs Is Nothing OrElse drs.Count = 0 Then
                    MsgBox(GetLocalizedResource("frmMain_8808_Could_not_find_badge_activity_with_id_") & iActivityID)
                    ' Leaves the Try block, so nothing is updated and no refresh happens when the
                    ' ID does not exist.
                    Exit Try
                End If

                sSQL = "UPDATE badge_activities SET deleted_at=NULL, updated_at=NOW() WHERE id = " & iActivityID
                ExecuteNonQuery(sSQL)

                Dim iZoneID As Integer = NullToInteger(drs(0)("zone_end_id"), -1)
                Dim iUserID As Integer = NullToInteger(drs(0)("user_id"), -1)
                Dim bEntryGranted As Boolean = NullToBoolean(drs(0)("entry_granted"))

                ' The zone passed is the record's end zone, the zone the person was moving into.
                ProcessBadgeActivityPairing(iActivityID, iUserID, iZoneID, bEntryGranted)

                'now if there was a paired activity, need to RESTORE that too
                Dim iPairedActivityID As Integer = NullToInteger(drs(0)("paired_activity_id"), -1)
                ' A null paired_activity_id becomes -1 and skips this step; otherwise the paired
                ' record gets the same pairing pass using its own end zone, user and grant flag.
                If iPairedActivityID <> -1 Then
                    drs = GetDataRowsBySQL("SELECT * from badge_activities where id = " & iPairedActivityID)
                    If drs IsNot Nothing AndAlso drs.Count > 0 Then
                        iZoneID = NullToInteger(drs(0)("zone_end_id"), -1)
                        iUserID = NullToInteger(drs(0)("user_id"), -1)
                        bEntryGranted = NullToBoolean(drs(0)("entry_granted"))
                        ProcessBadgeActivityPairing(iPairedActivityID, iUserID, iZoneID, bEntryGranted)
                    End If
                End If

                lblAHRecordCount.Text = GetLocalizedResource("frmMain_8831_Record_Count_") & dgvActHistory.Rows.Count

                ' Occupancy is rebuilt after pairing so that counts reflect the restored record,
                ' and the search runs last to redraw the grid.
                FillZoneOccupancyFromUsersDT()
                UpdateZoneOccupancies()

                SearchActivityHistory()
            Catch ex As Exception
                AddToAppSpecificDatabaseLog("contextMenuItemRestore_Click: " & ex.Message)
                MsgBox("contextMenuItemRestore_Click: " & ex.Message)
            End Try


            End If
    End Sub

    ''' <summary>
    ''' Manual exit of the user held in m_iSelectedUserID from every zone, requiring edit rights
    ''' rather than admin rights.
    ''' </summary>
    Private Sub ExitUserToolStripMenuItem_Click(sender As Object, e As EventArgs)


        If Not LoggedInUser.CanEdit Then
            GiveOptionToLogin(GetLocalizedResource("frmMain_8912_Only_administrators_can_manually_exit_a_user"))
            If Not LoggedInUser.CanEdit Then Exit Sub
        End If
        ' The prompt is built from configurable names for the user and zone concepts, so the
        ' wording follows the site's terminology.
        If MsgBox(GetLocalizedResource("frmMain_8916_Are_you_sure_you_would_like_to_Exit_this_") & g_Settings.NCUser & GetLocalizedResource("frmMain_8916_1__from_All_") & g_Settings.NCPluralZone & GetLocalizedResource("frmMain_8916_2"), MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
            Dim sError As String = ""
            Try
                'Exit all zones that this user is in
                XPE_ExitUser(m_iSelectedUserID, FindOrCreateServerReader(), GetLocalizedResource("frmMain_8922_Exited_manually_on_Server"), sError)
            Catch ex As Exception
                ' A failure is only logged here, with no message box; anything returned in sError
                ' is not shown.
                AddToAppSpecificDatabaseLog("ExitUserToolStripMenuItem_Click: " & ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Swaps the start and end zone of the selected activity in the database and in the grid row,
    ''' then re-runs pairing and refreshes.
    ''' </summary>
    Private Sub contextMenuItemFlipDirection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not LoggedInUser.CanEdit Then
            GiveOptionToLogin(GetLocalizedResource("frmMain_8963_Only_administrators_can_reverse_travel_direction"))
            If Not LoggedInUser.CanEdit Then Exit Sub
        End If

        Dim msgbx As MsgBoxResult
        msgbx = MsgBox(GetLocalizedResource("frmMain_8967_This_should_only_be_used_to_correct_a_SafetyAttendant_error_Are_you_sure_you_would_like_to_reverse_the_travel_direction_for_this_activity_record"), MsgBoxStyle.YesNo, "")

        ' The ID is read whatever the answer to the prompt, but it is used only when the answer is
        ' Yes.
        Dim iActivityID As Integer = Val(dgvActHistory.Item("ID", m_iSelectedRowIndex).Value)

        If msgbx = MsgBoxResult.Yes Then
            Dim sSQL As String = ""
            Dim drs As System.Data.DataRowCollection = Nothing
            Try
                drs = GetDataRowsBySQL("SELECT * from badge_activities where id = " & iActivityID)
                If drs Is Nothing OrElse drs.Count = 0 Then
                    MsgBox("Could not find badge activity with id: " & iActivityID)
                    Exit Try
                End If

                ' These values come from the row before the swap, so iStartZoneID holds what
                ' becomes the new end zone; e.g. a record of zone 3 to zone 7 becomes 7 to 3 and
                ' pairing is run with zone 3.
                Dim iEndZoneID As Integer = NullToInteger(drs(0)("zone_end_id"), -1)
                Dim iStartZoneID As Integer = NullToInteger(drs(0)("zone_start_id"), -1)
                Dim iUserID As Integer = NullToInteger(drs(0)("user_id"), -1)
                Dim bEntryGranted As Boolean = NullToBoolean(drs(0)("entry_granted"))

                'Flip start and end zones
                'For requirement 4.121 
                sSQL = "UPDATE badge_activities SET updated_at=NOW(), zone_start_id=" & iEndZoneID & ", zone_end_id=" & iStartZoneID & " WHERE id=" & iActivityID
                ExecuteNonQuery(sSQL)

                'Check that this activity doesn't pair up with some other activity, if it does, flip that too
                ProcessBadgeActivityPairing(iActivityID, iUserID, iStartZoneID, bEntryGranted)

                ' paired_activity_id comes from the same pre-swap snapshot; the paired record is
                ' not flipped here, only re-paired using its current end zone, held in the reused
                ' iStartZoneID variable.
                Dim iPairedActivityID As Integer = NullToInteger(drs(0)("paired_activity_id"), -1)
                If iPairedActivityID <> -1 Then
                    drs = GetDataRowsBySQL("SELECT * from badge_activities where id = " & iPairedActivityID)
                    If drs IsNot Nothing AndAlso drs.Count > 0 Then
                        iStartZoneID = NullToInteger(drs(0)("zone_end_id"), -1)
                        iUserID = NullToInteger(drs(0)("user_id"), -1)
                        bEntryGranted = NullToBoolean(drs(0)("entry_granted"))

                        ProcessBadgeActivityPairing(iPairedActivityID, iUserID, iStartZoneID, bEntryGranted)
                    End If
                End If

                'then flip the grid row
                Dim sEnd As String
                Dim sStart As String
                ' The grid cells are swapped in place instead of re-reading this row; the column
                ' names depend on the configured zone name, e.g. "Start Zone" and "End Zone".
                sEnd = dgvActHistory.Item("End " & g_Settings.NCZone & "", m_iSelectedRowIndex).Value
                sStart = dgvActHistory.Item("Start " & g_Settings.NCZone & "", m_iSelectedRowIndex).Value
                dgvActHistory.Item("Start " & g_Settings.NCZone & "", m_iSelectedRowIndex).Value = sEnd
                dgvActHistory.Item("End " & g_Settings.NCZone & "", m_iSelectedRowIndex).Value = sStart

                UpdateZoneOccupancies()

                Dim userRowNode As TreeNode = FindHighlightedMainNode()
                ' When the highlighted tree node has image index 0, the flag passed is whether
                ' filter view index 0 is selected; for any other node it is False.
                FillFilteredActivity(userRowNode, IIf(userRowNode.ImageIndex = 0, cboFilterView.SelectedIndex = 0, False), My.Settings._filter_activity_max_records)
            Catch ex As Exception
                AddToAppSpecificDatabaseLog("contextMenuItemFlipDirection_Click: " & ex.Message)
                MsgBox("contextMenuItemFlipDirection_Click: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the activity history grid to a CSV file chosen by the user.
    ''' </summary>
    Private Sub ExportDataAsCSVToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        SaveFileDialog1.Title = GetLocalizedResource("frmMain_10269_Save_Activity_as_CSV")
        SaveFileDialog1.Filter = "CSV Files(*.CSV)|*.CSV| All files (*.*)|*.*"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ExportGridDataToCSV(SaveFileDialog1.FileName, dgvActHistory)
        End If
    End Sub

    ''' <summary>
    ''' Same export as the handler above, bound to a second menu item.
    ''' </summary>
    Private Sub ExportDataAsCSVToolStripMenuItem_Click(sender As Object, e As EventArgs)
        SaveFileDialog1.Title = GetLocalizedResource("frmMain_10269_Save_Activity_as_CSV")
        SaveFileDialog1.Filter = "CSV Files(*.CSV)|*.CSV| All files (*.*)|*.*"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ExportGridDataToCSV(SaveFileDialog1.FileName, dgvActHistory)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user choose hidden grid columns, stores their indexes as a comma-separated setting
    ''' and reapplies them.
    ''' </summary>
    Private Sub SetVisibleColumnsToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim columnList As List(Of Integer) = New List(Of Integer)

        If frmSetVisiblecolumns.ShowSetVisibleColumns(dgvActHistory, columnList) = DialogResult.OK Then
            Dim hiddenColumns As String = ""
            For Each column In columnList
                ' Joins indexes with a trailing comma that TrimEnd removes, e.g. {2, 5} gives
                ' "2,5"; an empty list stores an empty string.
                hiddenColumns &= column & ","
            Next
            hiddenColumns = hiddenColumns.TrimEnd(",")
            My.Settings._display_hidden_activity_columns = hiddenColumns
            ' Settings are saved before SetActivityViewHiddenColumns is called, so the new value
            ' persists across restarts.
            My.Settings.Save()
            SetActivityViewHiddenColumns()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the filter lists so that they include or exclude deleted records to match the
    ''' checkbox.
    ''' </summary>
    Private Sub chkShowDeleted_CheckedChanged(sender As Object, e As EventArgs)
        FillActivityHistoryComboboxes(chkAHShowDeleted.Checked)
    End Sub

    ''' <summary>
    ''' Pressing Enter in the user list opens its drop-down instead of leaving it closed.
    ''' </summary>
    Private Sub cboAHUsers_KeyUp(sender As Object, e As KeyEventArgs)
        Dim cmb As ComboBox = CType(sender, ComboBox)
        If e.KeyCode = Keys.Enter Then
            cmb.DroppedDown = True
        End If
    End Sub

    ''' <summary>
    ''' Colours every row after binding: red for deleted rows, orange for refused access, white
    ''' otherwise.
    ''' </summary>
    Private Sub dgvActHistory_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs)
        ' Red is used only when deleted rows are shown, the paired view is off and a Deleted
        ' column exists; the Access Granted column is read unconditionally, so it must be present.
        Dim bShouldCheckDeleted As Boolean = chkAHShowDeleted.Checked AndAlso Not chkAHPairedActivities.Checked AndAlso dgvActHistory.Columns.Contains("Deleted")

        For Each row As DataGridViewRow In dgvActHistory.Rows
            ' Deleted is tested first, so a deleted row that was also refused access is shown red,
            ' not orange.
            If bShouldCheckDeleted AndAlso NullToString(row.Cells("Deleted").Value, "") = "Yes" Then
                row.DefaultCellStyle.BackColor = Color.Red

            ElseIf NullToString(row.Cells("Access Granted").Value, "") = "False" Then
                row.DefaultCellStyle.BackColor = Color.Orange
            Else
                ' White is set explicitly so that every row ends up with a defined colour.
                row.DefaultCellStyle.BackColor = Color.White
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Stretches each child control to the panel width, less 2 pixels and less 17 more when the
    ''' vertical scrollbar shows; e.g. a 300 pixel panel with a scrollbar gives 281.
    ''' </summary>
    Private Sub FlowLayoutPanel2_Resize(sender As Object, e As EventArgs)
        For Each ctrl As Control In FlowLayoutPanel2.Controls
            Dim iBonus As Integer = FlowLayoutPanel2.Width - 2
            If FlowLayoutPanel2.VerticalScroll.Visible Then
                iBonus -= 17
            End If
            ctrl.Width = iBonus
        Next
    End Sub


#Region "Activity History"
    ''' <summary>
    ''' Fills the filter lists from the database, but only those whose checkbox is ticked, all
    ''' through one read-only connection.
    ''' </summary>
    Private Sub FillActivityHistoryComboboxes(bShowDeleted As Boolean)
        Dim Conn As DbConnection = Nothing
        Dim Cmd As DbCommand = Nothing

        Try
            ' ReadOnlyString is appended to the global connection string, so every list query here
            ' uses the read-only form of the connection.
            Conn = NewDBConnection(g_sConn & ReadOnlyString())
            Conn.Open()

            Cmd = NewDbCommand("", Conn)

            'Fill the combo lists
            If chkCompany.Checked Then
                cboAHCompanies.Items.Clear()
                If bShowDeleted Then
                    Cmd.CommandText = "SELECT id,name FROM companies ORDER BY name"
                Else
                    Cmd.CommandText = "SELECT id,name FROM companies WHERE deleted_at IS NULL ORDER BY name"
                End If
                FillComboOrListFromDbCmd(cboAHCompanies, Cmd.CommandText, Conn)
            End If

            If chkUser.Checked Then
                cboAHUsers.Items.Clear()

                ' || concatenation (+ on SQL Server): an empty or null mi adds nothing, otherwise a space and
                ' the initial, e.g. "Smith, Ann" or "Smith, Ann Q".
                Dim constAHUserNameSqlPart As String = If(g_iConnType = DB_TYPES.SQLServer, "last_name + ', ' + first_name + CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' + mi END", "last_name || ', ' || first_name || CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' || mi END")

                If bShowDeleted Then
                    Cmd.CommandText = "SELECT id," & constAHUserNameSqlPart + " AS name" + " FROM users ORDER BY last_name ASC, first_name ASC"
                Else
                    Cmd.CommandText = "SELECT id," & constAHUserNameSqlPart + " AS name" + " FROM users WHERE deleted_at IS NULL ORDER BY last_name ASC, first_name ASC"
                End If
                FillComboOrListFromDbCmd(cboAHUsers, Cmd.CommandText, Conn)
            End If

            If chkBadgeNo.Checked Then
                txtAHBadge.Text = ""
            End If

            If chkReader.Checked Then
                cboAHReaders.Items.Clear()
                'Usually there is only one reader but you never know if they add a whole bunch by accident later..
                Cmd.CommandText = "SELECT id,name FROM readers WHERE deleted_at IS NULL ORDER BY name"
                FillComboOrListFromDbCmd(cboAHReaders, Cmd.CommandText, Conn)
            End If

            If chkDoor.Checked Then
                cboAHDoors.Items.Clear()
                If bShowDeleted Then
                    Cmd.CommandText = "SELECT id,name FROM doors ORDER BY name"
                Else
                    Cmd.CommandText = "SELECT id,name FROM doors WHERE deleted_at IS NULL ORDER BY name"
                End If
                FillComboOrListFromDbCmd(cboAHDoors, Cmd.CommandText, Conn)
            End If

            If chkZones.Checked Then
                lstAHZones.Items.Clear()
                If bShowDeleted Then
                    'Requirement 4.85 added zone_outside <> boolean_true
                    Cmd.CommandText = "SELECT id,zones.name FROM zones WHERE zones.zone_outside <> 1 ORDER BY zones.name"
                Else
                    Cmd.CommandText = "SELECT id,zones.name FROM zones WHERE deleted_at IS NULL AND zones.zone_outside <> 1 ORDER BY zones.name"
                End If
                FillComboOrListFromDbCmd(lstAHZones, Cmd.CommandText, Conn)
            End If

            If chkAHBadgeTypes.Checked Then
                cboAHBadgeTypes.Items.Clear()
                If bShowDeleted Then
                    Cmd.CommandText = "SELECT id,name FROM badge_types ORDER BY name"
                Else
                    Cmd.CommandText = "SELECT id,name FROM badge_types WHERE deleted_at IS NULL ORDER BY name"
                End If
                FillComboOrListFromDbCmd(cboAHBadgeTypes, Cmd.CommandText, Conn)
            End If
        Catch ex As Exception
            ' The message includes the last command text set, which identifies the query that
            ' failed.
            MsgBox("FillAHCbos: " & If(Cmd IsNot Nothing, Cmd.CommandText, "") & vbNewLine & ex.Message)
        Finally
            ' Runs on success and failure alike, so the connection opened above is always passed
            ' back to be closed.
            CloseCmdAndConn(Cmd, Conn)
        End Try

    End Sub

    ''' <summary>
    ''' Returns every activity history filter to its unticked, disabled, empty state.
    ''' </summary>
    Private Sub ResetAHControls()
        chkCompany.Checked = False
        chkDate.Checked = False
        chkDoor.Checked = False
        chkZones.Checked = False
        chkReader.Checked = False
        chkUser.Checked = False
        chkBadgeNo.Checked = False
        chkAHBadgeTypes.Checked = False

        ' The date pickers are only disabled; their selected dates are left as they were.
        dtpAHFrom.Enabled = False
        dtpAHTo.Enabled = False

        ' Each panel is shrunk to one pixel below its checkbox, so only the checkbox stays visible
        ' and the filter controls are hidden.
        pnlAHFilterDate.Height = chkDate.Bottom + 1
        pnlAHFilterCompany.Height = chkCompany.Bottom + 1
        pnlAHFilterDoor.Height = chkDoor.Bottom + 1
        pnlAHFilterZones.Height = chkZones.Bottom + 1
        pnlAHFilterReader.Height = chkReader.Bottom + 1
        pnlAHFilterUser.Height = chkUser.Bottom + 1
        pnlAHFilterBadge.Height = chkBadgeNo.Bottom + 1
        pnlAHFilterBadgeTypes.Height = chkAHBadgeTypes.Bottom + 1

        ' SelectedIndex -1 clears the selection without removing the loaded items.
        cboAHCompanies.SelectedIndex = -1
        cboAHCompanies.Enabled = False

        cboAHDoors.SelectedIndex = -1
        cboAHDoors.Enabled = False

        lstAHZones.SelectedIndex = -1
        lstAHZones.Enabled = False

        cboAHReaders.SelectedIndex = -1
        cboAHReaders.Enabled = False

        cboAHUsers.SelectedIndex = -1
        cboAHUsers.Enabled = False

        txtAHBadge.Text = ""
        txtAHBadge.Enabled = False
    End Sub


#End Region

End Class
