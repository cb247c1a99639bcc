' Holds the filter and edit logic for the activity-history screen of the main form, plus helpers
' that soft-delete, restore or sync related database rows. Each filter checkbox enables its picker
' and reloads the choices from the database, taking in deleted rows when the show-deleted box is
' checked. It then reselects the earlier choice by ID and resizes its panel to show or hide the
' picker. Right-clicking a selected grid row stores its index in m_iSelectedRowIndex, which the
' delete handler reads later. That handler marks the badge activity as deleted, re-runs pairing
' for it and its paired activity, refreshes zone occupancy and repeats the search. The database
' helpers take the caller's connection and transaction and build their SQL text directly.
Imports System.Data.Common
Imports System.Text
Imports QRCoder
Imports System.ComponentModel
Imports System.Management
Imports Microsoft.Diagnostics.Runtime
Imports XPressEntry.AppSettings.SustainedSetting
Imports System.ServiceModel
Imports AForge.Video.DirectShow
Imports System.Xml.Serialization
Imports Twilio
Imports Twilio.Rest.Api.V2010.Account

Imports Ralvaria.ScheduleTimer
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Forms
Imports Ralvaria.Controls.ControlsEnums


Imports XPressEntry
Imports XPressEntryAPIServiceInterface
Imports XPressReports
Imports Ralvaria.DatabaseSync


Imports XPressEntryForms
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Media


Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase

    ''' <summary>
    ''' Grid row index captured on the last right-click that opened the edit menu.
    ''' contextMenuItemDelete_Click reads it to find the ID cell, so it refers to the grid as it was
    ''' when the menu opened.
    ''' </summary>
    Private m_iSelectedRowIndex As Integer

    ''' <summary>
    ''' Filter controls: each filter pairs a checkbox with a picker inside its own panel, and the
    ''' checkbox's CheckedChanged handler enables the picker and grows or shrinks that panel.
    ''' </summary>
    Friend WithEvents dtpAHFrom As DateTimePicker
    Friend WithEvents dtpAHTo As DateTimePicker
    Friend WithEvents cboAHCompanies As ComboBox
    Friend WithEvents cboAHReaders As ComboBox
    Friend WithEvents chkZones As CheckBox
    Friend WithEvents chkDoor As CheckBox
    Friend WithEvents chkReader As CheckBox
    Friend WithEvents chkUser As CheckBox
    Friend WithEvents chkCompany As CheckBox
    Friend WithEvents cboAHDoors As ComboBox
    Friend WithEvents cboAHUsers As ComboBox
    Friend WithEvents lstAHZones As ListBox
    Friend WithEvents lblAHRecordCount As Label
    Friend WithEvents cmsEditActivity As ContextMenuStrip
    Friend WithEvents contextMenuItemDelete As ToolStripMenuItem
    Friend WithEvents chkAHPairedActivities As CheckBox
    Friend WithEvents cmsExportData As ContextMenuStrip
    Friend WithEvents chkAHShowDeleted As CheckBox
    Friend WithEvents contextMenuItemRestore As ToolStripMenuItem
    ''' <summary>
    ''' Filter panels whose Height the CheckedChanged handlers set. Shrinking a panel to just below
    ''' its checkbox hides the picker placed beneath it.
    ''' </summary>
    Friend WithEvents pnlAHFilterDate As Panel
    Friend WithEvents pnlAHFilterCompany As Panel
    Friend WithEvents pnlAHFilterUser As Panel
    Friend WithEvents pnlAHFilterZones As Panel
    Friend WithEvents pnlAHFilterDoor As Panel
    Friend WithEvents pnlAHFilterReader As Panel
    Friend WithEvents pnlAHFilterBadgeTypes As Panel
    Friend WithEvents chkAHBadgeTypes As CheckBox
    Friend WithEvents cboAHBadgeTypes As ComboBox
    Friend WithEvents pnlAHFilterBadge As Panel
    Friend WithEvents txtAHBadge As TextBox
    Friend WithEvents chkBadgeNo As CheckBox
    Friend WithEvents chkDate As CheckBox




#Region "Edit Activity History "


    ''' <param name="sAssociatedTable">for use when we want to match up date/time between two tables. Example: Record in Notificaiton_RECIPIENTS refers to an id in Notifications.
    ''' So this tells it to look up the created_at in the sAssociatedTable using sAssociatedField in the DeletedOrRestore records in Notifications with the same id. 
    ''' The refernce is then used in this case as this function uses the right index when looking for records to restore. (in the case of the original record in 'Notifications' getting deleted 
    ''' more than once, and getting restored only once.)</param>
    ''' <param name="sAssociatedField">for use when we want to match up date/time between two tables. Example: Record in Notificaiton_RECIPIENTS refers to an id in Notifications.
    ''' So this tells it to look up the created_at in the sAssociatedTable using sAssociatedField in the DeletedOrRestore records in Notifications with the same id.
    ''' The refernce is then used in this case as this function uses the right index when looking for records to restore. (in the case of the original record in 'Notifications' getting deleted 
    ''' more than once, and getting restored only once.)</param>
    Private Function DeleteOrRestoreRelatedRows(ByVal sTableName As String, ByVal sRelatedTableName As String, ByVal sRelatedFieldName As String, ByVal sRelatedFieldValue As Integer, ByVal bUnDelete As Boolean, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String, ByVal dDeletedAt As Date, Optional ByVal sAdditionalWhere As String = "", Optional ByVal sAssociatedTable As String = "", Optional ByVal sAssociatedField As String = "", Optional ByVal bActuallyDelete As Boolean = False) As Integer
        ' Soft-deletes, hard-deletes or restores the rows of sRelatedTableName whose
        ' sRelatedFieldName equals sRelatedFieldValue, and returns the value from ExecuteNonQuery.
        ' sTableName is not used in building the statement.
        Dim sSQL As String
        Dim sAssociatedsSQL As String = ""

        ' sErr is restored from this copy after the statement runs, so the caller's error text
        ' only changes when the statement reports a failure.
        Dim sErrOrig As String = sErr
        sSQL = ""
        If bUnDelete Then
            sAssociatedsSQL = ""
            If sAssociatedTable <> "" And sAssociatedField <> "" Then
                ' Finds records in the associated table that the related rows point to and that
                ' are still deleted. Related rows pointing at them are left deleted, so a child is
                ' not restored while its parent stays deleted.
                Dim dt As DataTable = GetDataTableBySQL("SELECT id FROM " & sAssociatedTable & " WHERE id IN(SELECT " & sAssociatedField & " FROM " & sRelatedTableName & " WHERE " & sRelatedFieldName & "= '" & CStr(sRelatedFieldValue) & "') AND deleted_at IS NOT NULL", conn, trans, sErr)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        ' Builds a comma list of the still-deleted associated IDs, e.g. "7, 9, "
                        ' for IDs 7 and 9.
                        sAssociatedsSQL &= dr("id") & ", "
                    Next
                    If sAssociatedsSQL.Length > 2 Then
                        ' Drops the trailing ", " so the list fits in NOT IN, e.g. "7, 9, "
                        ' becomes "7, 9".
                        sAssociatedsSQL = sAssociatedsSQL.Substring(0, sAssociatedsSQL.Length - 2)
                    End If
                End If
            End If
            ' Restore clears deleted_at and stamps updated_at, but only for rows whose deleted_at
            ' falls inside the time window added next.
            sSQL = "UPDATE " & sRelatedTableName & " SET updated_at=NOW(), deleted_at=NULL WHERE " & sRelatedFieldName & "= '" & CStr(sRelatedFieldValue) & "'"
            'Actually we're now allowing both since it turns out they are the same date, but there is another variable that is now a few hundredths off.
            sSQL &= " AND (datetime(deleted_at) > '" & Format(dDeletedAt.ToUniversalTime().AddMinutes(-1), "yyyy-MM-dd HH:mm:ss.FFFFFFF") & "' AND  datetime(deleted_at) < '" & Format(dDeletedAt.ToUniversalTime().AddMinutes(1), "yyyy-MM-dd HH:mm:ss.FFFFFFF") & "') "
            If sAssociatedsSQL <> "" Then
                ' Excludes related rows that still point to a deleted associated record. With the
                ' list "7, 9" this appends "AND field NOT IN(7, 9)".
                sSQL &= " AND " & sAssociatedField & " NOT IN(" & sAssociatedsSQL & ")"
            End If

        Else
            If bActuallyDelete Then
                ' bActuallyDelete removes the rows outright instead of stamping deleted_at. This
                ' branch is taken only when bUnDelete is False.
                sSQL = "DELETE FROM " & sRelatedTableName & "  WHERE " & sRelatedFieldName & "= '" & CStr(sRelatedFieldValue) & "'"
            Else
                ' The soft delete touches only rows not already deleted, so rows deleted earlier
                ' keep their older deleted_at. The restore window therefore will not bring them
                ' back along with this batch.
                sSQL = "UPDATE " & sRelatedTableName & " SET updated_at=NOW(), deleted_at=NOW() WHERE deleted_at IS NULL AND " & sRelatedFieldName & "= '" & CStr(sRelatedFieldValue) & "'"
            End If
        End If

        ' The extra clause is appended in all three branches and is joined with AND after the
        ' conditions already built.
        If sAdditionalWhere <> "" Then
            sSQL &= " AND " & sAdditionalWhere
        End If
        Dim iRet As Integer = ExecuteNonQuery(sSQL, sErr, conn, trans, 0)
        ' A statement that fails leaves its FAILURE text in sErr for the caller. Otherwise any
        ' text added here, including by the associated lookup, is discarded.
        If Not sErr.Contains("FAILURE") Then
            sErr = sErrOrig
        End If


        Return iRet

    End Function

    ''' <summary>
    ''' Syncs a muster-site link table with the IDs in the list box: active rows for IDs not in the
    ''' list are soft-deleted, then rows are inserted for listed IDs that have no active row.
    ''' </summary>
    Private Function SaveRelatedMusterSiteData(ByVal iInsertedID As Integer, ByVal sTable As String, ByVal lbSelected As ListBox, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String, ByVal sFieldName As String)
        Dim sSQL As String
        Dim sEntryFilter As String = ""


        Dim sbWhere As New StringBuilder

        ' With an empty list no NOT IN filter is added, so the update soft-deletes every active
        ' row for this muster site.
        If lbSelected.Items.Count > 0 Then
            sbWhere.Append(" AND " & sFieldName & " NOT IN(")
            For Each itemChecked As ItemWithID In lbSelected.Items
                sbWhere.Append(itemChecked.ID).Append(",")
            Next

            ' Removes the trailing comma. IDs 3 and 5 give " AND field NOT IN(3,5)".
            sbWhere.Remove(sbWhere.Length - 1, 1)
            sbWhere.Append(")")
            sEntryFilter = sbWhere.ToString
        End If
        sSQL = "UPDATE " & sTable & " SET updated_at=NOW(), deleted_at=NOW() WHERE deleted_at IS NULL 
                                           AND muster_site_id=" & iInsertedID & sEntryFilter

        ExecuteNonQuery(sSQL, sErr, conn, trans, 0)
        Dim aExistingIDs As New List(Of Integer)

        ' Read after the update, so only rows that survived it count as existing and are not
        ' inserted again.
        Dim dt As DataTable = GetDataTableBySQL("SELECT id, " & sFieldName & ", muster_site_id FROM " & sTable & " WHERE deleted_at IS NULL AND muster_site_id=" & CStr(iInsertedID), conn, trans, sErr)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                aExistingIDs.Add(CInt(dr(sFieldName)))
            Next
        End If

        ' Inserts a link only for listed IDs that lack an active row. IDs already linked keep
        ' their existing row and its created_at.
        For Each itemChecked As ItemWithID In lbSelected.Items
            If Not aExistingIDs.Contains(CInt(itemChecked.ID)) Then
                Dim sFields As New List(Of String)
                Dim sVals As New List(Of Object)
                sFields.Add(sFieldName)
                sFields.Add("muster_site_id")
                sFields.Add("created_at")
                sFields.Add("updated_at")
                sVals.Add(CInt(itemChecked.ID))
                sVals.Add(iInsertedID)
                sVals.Add(modAPIInterface.UtcNowForDBInsert())
                sVals.Add(modAPIInterface.UtcNowForDBInsert())
                ' Inserts with the caller's connection and transaction, so the new rows join the
                ' same unit of work as the update above.
                InsertRecord(sFields, sVals, sTable, g_sConn, 0, conn, trans, sErr, False, -1)
            End If
        Next

    End Function


    ''' <summary>
    ''' Clears the text of every control whose runtime type is exactly TextBox. Types derived from
    ''' TextBox do not match the GetType comparison. With bRecurse set, it walks nested containers
    ''' to any depth.
    ''' </summary>
    Private Sub ClearTextBoxes(ByRef container As Control, bRecurse As Boolean)
        For Each ctl As Control In container.Controls
            If ctl.GetType Is GetType(System.Windows.Forms.TextBox) Then
                ctl.Text = String.Empty
            End If
            If bRecurse Then
                If ctl.HasChildren Then
                    ClearTextBoxes(ctl, bRecurse)
                End If
            End If
        Next
    End Sub

    Private Sub btnHistorySearch_Click(sender As Object, e As EventArgs)
        ' A Static flag keeps its value across calls, so a click that arrives while a search is
        ' still running is ignored. Finally clears the flag even when the search throws, so later
        ' clicks still work.
        Static bProcessing As Boolean = False
        If Not bProcessing Then
            bProcessing = True
            Try
                SearchActivityHistory()
            Catch ex As Exception
                AddToAppSpecificDatabaseLog("Error searching Activity History: " & GetExceptionText(ex, 25), LOG_TYPE.LOG_ERROR, LOG_SOURCE.LOG_SERVER)
                MsgBox("Error searching Activity History: " & ex.Message)
            Finally
                bProcessing = False
            End Try
        End If
    End Sub



    ''' <summary>
    ''' Same layout rule as the other filters: checked sets the panel to the picker bottom plus 2 so
    ''' the picker shows, and unchecked sets it to the checkbox bottom plus 1 so the picker is
    ''' hidden.
    ''' </summary>
    Private Sub chkDate_CheckedChanged(sender As Object, e As EventArgs)
        dtpAHFrom.Enabled = chkDate.Checked
        dtpAHTo.Enabled = chkDate.Checked
        If chkDate.Checked Then
            pnlAHFilterDate.Height = dtpAHTo.Bottom + 2
        Else
            pnlAHFilterDate.Height = chkDate.Bottom + 1
        End If
    End Sub

    Private Sub chkCompany_CheckedChanged(sender As Object, e As EventArgs)
        cboAHCompanies.Enabled = chkCompany.Checked
        If chkCompany.Checked Then
            ' The current selection is saved before the list is cleared so it can be reselected by
            ' ID after reloading. Toggling the box therefore refreshes the list without losing the
            ' choice.
            Dim objItem As ItemWithID = CType(cboAHCompanies.SelectedItem, ItemWithID)
            cboAHCompanies.Items.Clear()
            Dim sSQL As String = ""
            ' Show-deleted decides whether deleted companies appear, so a filter can target
            ' history of records that were removed since.
            If chkAHShowDeleted.Checked Then
                sSQL = "SELECT id,name FROM companies ORDER BY name"
            Else
                sSQL = "SELECT id,name FROM companies WHERE deleted_at IS NULL ORDER BY name"
            End If
            modDatabase.FillComboOrListFromDbCmd(cboAHCompanies, sSQL, Nothing)
            If Not objItem Is Nothing Then
                ItemWithID.SetComboEntry(cboAHCompanies, objItem.ID, False)
            End If
            pnlAHFilterCompany.Height = cboAHCompanies.Bottom + 2
        Else
            pnlAHFilterCompany.Height = chkCompany.Bottom + 1
        End If
    End Sub

    Private Sub chkUser_CheckedChanged(sender As Object, e As EventArgs)
        cboAHUsers.Enabled = chkUser.Checked
        If chkUser.Checked Then
            Dim objItem As ItemWithID = CType(cboAHUsers.SelectedItem, ItemWithID)
            cboAHUsers.Items.Clear()
            ' Builds "last, first" plus a space and the middle initial only when mi is non-empty,
            ' e.g. "Smith, Jane A" or "Smith, Jane". SQL Server joins text with +, the other
            ' databases with ||.
            Dim sNameFields As String = If(g_iConnType = DB_TYPES.SQLServer, "last_name + ', ' + first_name + CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' + mi END", "last_name || ', ' || first_name || CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' || mi END")
            Try
                Dim sSQL As String = ""
                If chkAHShowDeleted.Checked Then
                    sSQL = "SELECT id," & sNameFields & " AS name FROM users ORDER BY last_name ASC"
                Else
                    sSQL = "SELECT id," & sNameFields & " AS name FROM users WHERE deleted_at IS NULL ORDER BY last_name ASC"
                End If
                modDatabase.FillComboOrListFromDbCmd(cboAHUsers, sSQL, Nothing)
                If Not objItem Is Nothing Then
                    ItemWithID.SetComboEntry(cboAHUsers, objItem.ID, False)
                End If
                cboAHUsers.Focus()
            Catch ex As Exception
                AddToAppSpecificDatabaseLog(GetLocalizedResource("frmMain_8650_Error_loading_users_for_Activity_History_filter_") & GetExceptionText(ex, 25), LOG_TYPE.LOG_ERROR, LOG_SOURCE.LOG_SERVER)
            End Try
            pnlAHFilterUser.Height = cboAHUsers.Bottom + 2
        Else
            pnlAHFilterUser.Height = chkUser.Bottom + 1
        End If
    End Sub

    Private Sub chkBadgeNo_CheckedChanged(sender As Object, e As EventArgs)
        txtAHBadge.Enabled = chkBadgeNo.Checked
        If chkBadgeNo.Checked Then
            ' The badge text is cleared each time the filter is switched on, so an old value never
            ' becomes a filter on its own.
            txtAHBadge.Text = ""
            pnlAHFilterBadge.Height = txtAHBadge.Bottom + 2
        Else
            pnlAHFilterBadge.Height = chkBadgeNo.Bottom + 1
        End If
    End Sub

    Private Sub chkZones_CheckedChanged(sender As Object, e As EventArgs)
        lstAHZones.Enabled = chkZones.Checked
        If chkZones.Checked Then
            ' Here the panel is resized before the list reloads, unlike the combo filters, which
            ' resize after.
            pnlAHFilterZones.Height = lstAHZones.Bottom + 2
            Dim objItem As ItemWithID = CType(lstAHZones.SelectedItem, ItemWithID)
            lstAHZones.Items.Clear()
            Dim sSQL As String = ""
            If chkAHShowDeleted.Checked Then
                ' Zones with zone_outside equal to 1 are left out of the choices in both modes.
                sSQL = "SELECT id,zones.name FROM zones WHERE zones.zone_outside <> 1 ORDER BY zones.name"
            Else
                sSQL = "SELECT id,zones.name FROM zones WHERE deleted_at IS NULL AND zones.zone_outside <> 1 ORDER BY zones.name"
            End If

            modDatabase.FillComboOrListFromDbCmd(lstAHZones, sSQL, Nothing)
            If Not objItem Is Nothing Then
                ' A list box is reselected by index found from the saved item rather than by
                ' SetComboEntry.
                lstAHZones.SelectedIndex = ItemWithID.GetListEntryIndex(objItem, lstAHZones)
            End If

        Else
            pnlAHFilterZones.Height = chkZones.Bottom + 1
        End If
    End Sub

    Private Sub chkDoor_CheckedChanged(sender As Object, e As EventArgs)
        cboAHDoors.Enabled = chkDoor.Checked
        If chkDoor.Checked Then
            ' Same reload-and-reselect pattern as the company filter, applied to doors.
            Dim objItem As ItemWithID = CType(cboAHDoors.SelectedItem, ItemWithID)
            cboAHDoors.Items.Clear()
            Dim sSQL As String = ""
            If chkAHShowDeleted.Checked Then
                sSQL = "SELECT id,name FROM doors ORDER BY name"
            Else
                sSQL = "SELECT id,name FROM doors WHERE deleted_at IS NULL ORDER BY name"
            End If
            modDatabase.FillComboOrListFromDbCmd(cboAHDoors, sSQL, Nothing)
            If Not objItem Is Nothing Then
                ItemWithID.SetComboEntry(cboAHDoors, objItem.ID, False)
            End If
            pnlAHFilterDoor.Height = cboAHDoors.Bottom + 2
        Else
            pnlAHFilterDoor.Height = chkDoor.Bottom + 1
        End If
    End Sub

    Private Sub chkReader_CheckedChanged(sender As Object, e As EventArgs)
        cboAHReaders.Enabled = chkReader.Checked
        If chkReader.Checked Then
            ' Same reload-and-reselect pattern, applied to readers.
            Dim objItem As ItemWithID = CType(cboAHReaders.SelectedItem, ItemWithID)
            cboAHReaders.Items.Clear()
            Dim sSQL As String = ""
            If chkAHShowDeleted.Checked Then
                sSQL = "SELECT id,name FROM readers ORDER BY name"
            Else
                sSQL = "SELECT id,name FROM readers WHERE deleted_at IS NULL ORDER BY name"
            End If
            modDatabase.FillComboOrListFromDbCmd(cboAHReaders, sSQL, Nothing)
            If Not objItem Is Nothing Then
                ItemWithID.SetComboEntry(cboAHReaders, objItem.ID, False)
            End If
            pnlAHFilterReader.Height = cboAHReaders.Bottom + 2
        Else
            pnlAHFilterReader.Height = chkReader.Bottom + 1
        End If
    End Sub

    Private Sub chkAHBadgeTypes_CheckedChanged(sender As Object, e As EventArgs)
        cboAHBadgeTypes.Enabled = chkAHBadgeTypes.Checked
        If chkAHBadgeTypes.Checked Then
            ' Same reload-and-reselect pattern, applied to badge types.
            Dim objItem As ItemWithID = CType(cboAHBadgeTypes.SelectedItem, ItemWithID)
            cboAHBadgeTypes.Items.Clear()
            Dim sSQL As String = ""
            If chkAHShowDeleted.Checked Then
                sSQL = "SELECT id,name FROM badge_types ORDER BY name"
            Else
                sSQL = "SELECT id,name FROM badge_types WHERE deleted_at IS NULL ORDER BY name"
            End If
            modDatabase.FillComboOrListFromDbCmd(cboAHBadgeTypes, sSQL, Nothing)
            If Not objItem Is Nothing Then
                ItemWithID.SetComboEntry(cboAHBadgeTypes, objItem.ID, False)
            End If
            pnlAHFilterBadgeTypes.Height = cboAHBadgeTypes.Bottom + 2
        Else
            pnlAHFilterBadgeTypes.Height = chkAHBadgeTypes.Bottom + 1
        End If
    End Sub


    Private Sub btnPrintActivity_Click(sender As Object, e As EventArgs)
        ' Only shows a message box; it produces no report.
        MsgBox("Reporting not yet implemented")
    End Sub


    ''' <summary>
    ''' Looks up a grid column by its name.
    ''' </summary>
    Private Function FindColumn(sString As String) As DataGridViewColumn
        Return dgvActHistory.Columns(sString)
    End Function

    Private Sub dgvActHistory_MouseClick(sender As Object, e As MouseEventArgs)
        ' Paired-activity view offers only the export menu. The per-row delete and restore menu
        ' appears only for the unpaired list.
        If Not chkAHPairedActivities.Checked Then
            Dim ht As DataGridView.HitTestInfo = dgvActHistory.HitTest(e.X, e.Y)

            ' HitTest returns -1 for headers and empty space, so the menu opens only on a
            ' right-click inside a data cell.
            If (ht.ColumnIndex <> -1) AndAlso (ht.RowIndex <> -1) AndAlso (e.Button = MouseButtons.Right) Then
                ' Only a right-click on an already selected row opens the menu. Clicking an
                ' unselected row does nothing.
                If dgvActHistory.Rows(ht.RowIndex).Selected Then
                    Dim dgr As DataGridViewRow = dgvActHistory.Rows(ht.RowIndex)
                    ' Restore is offered only when deleted rows are shown and the row's Deleted
                    ' cell reads "Yes". Otherwise Delete is offered.
                    If chkAHShowDeleted.Checked AndAlso dgvActHistory.Columns.Contains("Deleted") Then
                        If dgr.Cells("Deleted").Value = "Yes" Then
                            contextMenuItemDelete.Visible = False
                            contextMenuItemRestore.Visible = True
                        Else
                            contextMenuItemRestore.Visible = False
                            contextMenuItemDelete.Visible = True
                        End If
                    Else
                        contextMenuItemRestore.Visible = False
                        contextMenuItemDelete.Visible = True
                    End If
                    Dim mousePoint As Point = New Point(e.X, e.Y)
                    ' Saved for contextMenuItemDelete_Click, which runs after the menu closes and
                    ' cannot see the hit test.
                    m_iSelectedRowIndex = ht.RowIndex
                    cmsEditActivity.Show(dgvActHistory, mousePoint)
                End If

            End If
        Else
            If (e.Button = MouseButtons.Right) Then
                Dim mousePoint As Point = New Point(e.X, e.Y)
                cmsExportData.Show(dgvActHistory, mousePoint)
            End If

        End If
    End Sub

    Private Sub contextMenuItemDelete_Click(sender As Object, e As EventArgs)
        ' A non-admin is offered a login and is checked again afterwards. If the user is still not
        ' an admin, nothing is changed.
        If Not modLoggedInUser.LoggedInUser.IsAdmin() Then
            GiveOptionToLogin(GetLocalizedResource("frmMain_8792_Only_administrators_can_delete_activity_records"))
            If Not modLoggedInUser.LoggedInUser.IsAdmin() Then Return
        End If
        If MsgBox(GetLocalizedResource("frmMain_8796_This_should_only_be_used_to_correct_a_SafetyAttendant_error_Are_you_sure_you_would_like_to_permanently_delete_this_activity_record"), MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
            Dim sErr As String = ""
            ' Val turns a non-numeric ID cell into 0, and the lookup below then finds no row and
            ' reports it.
            Dim iIDToDelete As Integer = CInt(Val(dgvActHistory.Item("ID", m_iSelectedRowIndex).Value))
            Dim iPairedActivityID As Integer = -1
            Dim dr As DataRowCollection = Nothing
            Try
                Dim sQuery As String = "SELECT * from badge_activities where id = " & iIDToDelete
                ' The row is read before it is marked, so its zone, user, grant flag and paired ID
                ' are available for reprocessing afterwards.
                dr = modDatabase.GetDataRowsBySQL(sQuery, Nothing, Nothing, sErr, -1)
                If dr Is Nothing OrElse dr.Count = 0 Then
                    MsgBox(GetLocalizedResource("frmMain_8808_Could_not_find_badge_activity_with_id_") & iIDToDelete)
                    Return
                End If
                ' Marks the activity by setting deleted_at and updated_at. The row stays in the
                ' table.
                Dim sSQL As String = "UPDATE badge_activities SET deleted_at=NOW(), updated_at=NOW() WHERE id = " & iIDToDelete
                sErr = ""
                modDatabase.ExecuteNonQuery(sSQL, sErr, Nothing, Nothing, 0)

                'always re-process the zone occupancies since the activity history delete
                'may result in the re-calculated state of the location changing 

                Dim iIDZoneToReprocess As Integer = NullToInteger(dr(0)("zone_end_id"), -1)
                Dim iIDUser As Integer = NullToInteger(dr(0)("user_id"), -1)
                Dim bGranted As Boolean = NullToBoolean(dr(0)("entry_granted"))
                sErr = ""

                ' Re-pairs the deleted activity against its end zone and user so that zone
                ' occupancy reflects its removal.
                ProcessBadgeActivityPairing(iIDToDelete, iIDUser, iIDZoneToReprocess, bGranted, Nothing, Nothing, sErr)

                'same for the paired ID
                iPairedActivityID = NullToInteger(dr(0)("paired_activity_id"), -1)
                ' A paired ID of -1, which is what a null paired_activity_id becomes, means there
                ' is no partner to reprocess.
                If iPairedActivityID <> -1 Then
                    sQuery = "SELECT * from badge_activities where id = " & iPairedActivityID
                    sErr = ""
                    Dim drPaired As DataRowCollection = modDatabase.GetDataRowsBySQL(sQuery, Nothing, Nothing, sErr, -1)
                    If Not drPaired Is Nothing AndAlso drPaired.Count > 0 Then
                        iIDZoneToReprocess = NullToInteger(drPaired(0)("zone_end_id"), -1)
                        iIDUser = NullToInteger(drPaired(0)("user_id"), -1)
                        bGranted = NullToBoolean(drPaired(0)("entry_granted"))
                        sErr = ""
                        ' The partner is reprocessed using its own zone, user and grant flag
                        ' rather than those of the deleted row.
                        ProcessBadgeActivityPairing(iPairedActivityID, iIDUser, iIDZoneToReprocess, bGranted, Nothing, Nothing, sErr)
                    End If
                End If

                lblAHRecordCount.Text = GetLocalizedResource("frmMain_8831_Record_Count_") & dgvActHistory.Rows.Count
                ' Occupancy is refilled and pushed out only after both pairings are redone. The
                ' search then runs last so the grid shows the updated history.
                FillZoneOccupancyFromUsersDT()
                Me.UpdateZoneOccupancies(Nothing)

                SearchActivityHistory()
            Catch ex As Exception
                AddToAppSpecificDatabaseLog("Error deleting activity record " & iIDToDelete & ": " & GetExceptionText(ex, 25), LOG_TYPE.LOG_ERROR, LOG_SOURCE.LOG_SERVER)
                MsgBox("Error deleting activity record " & iIDToDelete & ": " & ex.Message)
            End Try


        End If

    End Sub


#End Region

End Class
