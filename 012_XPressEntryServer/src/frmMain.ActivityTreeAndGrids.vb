' Builds the zone, door and reader tree and fills the activity and muster grids, each time opening
' its own read-only connection unless the caller supplies one. LoadActivityTreeView fetches zones,
' sub-zones, doors and readers first. It then adds top-level zones under a root node, attaches
' sub-zones to their parents, and lets AddDoorNodesToZoneNode hang doors and logged-in readers
' under each zone. Both grid loaders save the grid's scroll position and selection before clearing
' its rows and restore them after refilling it, so the store call must come before the restore
' call for the same grid name. Failures are shown in a message box rather than thrown.
Imports System.Data.Common
Imports System.Data.SqlClient

Imports System.Runtime.InteropServices

Imports Ralvaria.Alerts
Imports Ralvaria.Certificates
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Email
Imports Ralvaria.Encryption
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.RFID
Imports Ralvaria.ScheduleTimer
Imports Ralvaria.Utilities

Imports XPressBadge.Controls
Imports XPressBadge.VM

Imports XPressEntry
Imports XPressEntryAPIServiceInterface


Imports XPressReports

Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase

    Friend WithEvents Granted As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Its checked state decides whether UpdateUsersTimeInside refreshes the list view or the data
    ''' grid.
    ''' </summary>
    Friend WithEvents chkShowImagesFilteredAct As System.Windows.Forms.CheckBox


#Region "Globals"

#End Region


    Public Sub LoadActivityTreeView()
        Dim sSQL As String, iTotal As Integer = 0, dtZones As DataRowCollection
        Dim sReaderSQL As String
        Dim dtDoors As DataRowCollection, dtReaders As DataRowCollection
        Dim iNumOccupancy As Integer
        Dim objReader As DataRow
        Dim tnNewZoneNode As TreeNode
        Dim iZoneIndex As Integer
        Dim objZone As DataRow
        Dim iNumOccupancyInZone As Integer
        Dim tnNewZoneNodeTopLevel As TreeNode
        Dim objTopLevel As TreeNode
        Dim connReadOnly As DbConnection = Nothing
        Dim strLoggedInFullName As String
        Dim strLoggedInFirstName As String
        Dim strLoggedInLastName As String
        Dim sWhere As String

        Try
            ' The read-only connection string is g_sConn with ReadOnlyString() appended. The
            ' Finally block closes and disposes this connection on every path, including the early
            ' exit.
            connReadOnly = NewDBConnection($"{g_sConn}{ReadOnlyString()}", DB_TYPES.NOT_SET_YET)
            connReadOnly.Open()

            Me.trvZonesDoors.Nodes.Clear()
            ' The root node's Tag is -1, which sets it apart from zone nodes whose Tag holds a
            ' zone id. Its text is filled in only at the end, once the occupancy total is known.
            g_EquipmentTreeNode = New TreeNode("", 0, 0)
            g_EquipmentTreeNode.Tag = -1
            Me.trvZonesDoors.Nodes.Add(g_EquipmentTreeNode)

            ' Top-level zones are undeleted zones with no parent, a parent id of zero or below, or
            ' a parent that has been deleted. zone_occupancy counts undeleted user_occupancy rows
            ' whose current zone is this zone.
            sSQL = "SELECT id,name,zone_outside,parent_zone_id," &
            "(SELECT COUNT(id) from user_occupancy where user_occupancy.deleted_at IS NULL AND current_zone_id=zones.id) as zone_occupancy" &
            " FROM zones WHERE zones.deleted_at IS NULL and (parent_zone_id IS NULL OR parent_zone_id <= 0 OR EXISTS (SELECT z2.id from zones z2 where z2.id = zones.parent_zone_ID and z2.deleted_at IS NOT NULL)) ORDER by name ASC"

            dtZones = GetDataRowsBySQL(sSQL, connReadOnly)

            ' Sub-zones are undeleted zones whose positive parent id points to an undeleted zone.
            ' These rows are attached under their parent nodes in the loop below.
            sSQL = "SELECT id,name,zone_outside,parent_zone_id," &
            "(SELECT COUNT(id) from user_occupancy where user_occupancy.deleted_at IS NULL AND current_zone_id=zones.id) as zone_occupancy" &
            " FROM zones WHERE zones.deleted_at IS NULL AND parent_zone_id IS NOT NULL AND parent_zone_id > 0 AND EXISTS (SELECT z1.id from zones z1 where z1.id=zones.parent_zone_id AND z1.deleted_at IS NULL) ORDER by name ASC"
            Dim dtZonesSub As DataRowCollection = GetDataRowsBySQL(sSQL, connReadOnly)

            sSQL = "SELECT * FROM doors WHERE doors.deleted_at IS NULL"
            dtDoors = GetDataRowsBySQL(sSQL, connReadOnly)

            strLoggedInFullName = ""
            ' SQL Server takes TOP 1 while the other database types take LIMIT 1. The subquery
            ' returns the display name of a user who still has an open (not logged out) session on
            ' the reader.
            If g_iConnType = DB_TYPES.SQLSERVER Then
                strLoggedInFullName = $"(SELECT TOP 1 {GetSQLForFullName()} FROM reader_activities            INNER JOIN users on users.id=reader_activities.user_id         WHERE users.deleted_at IS NULL AND reader_activities.reader_id=readers.id AND logged_out_at IS NULL   ORDER BY logged_out_at DESC) as logged_in_user_name"
            Else
                strLoggedInFullName = $"(SELECT {GetSQLForFullName()} FROM reader_activities            INNER JOIN users on users.id=reader_activities.user_id         WHERE users.deleted_at IS NULL AND reader_activities.reader_id=readers.id AND logged_out_at IS NULL   ORDER BY logged_out_at Desc LIMIT 1) as logged_in_user_name"
            End If

            If g_iConnType = DB_TYPES.SQLSERVER Then
                ' Despite its name, sWhere is the SELECT list. current_user_id is the user of an
                ' open session on the reader, and last_checked_in_at is that session's updated_at.
                ' Both are null when the reader has no open session.
                sWhere = $"readers.*, (SELECT TOP 1 user_id FROM reader_activities WHERE reader_id=readers.id AND logged_out_at IS NULL) as current_user_id, (SELECT TOP 1 ra.updated_at FROM reader_activities ra WHERE ra.reader_id=readers.id AND logged_out_at IS NULL ORDER BY logged_out_at Desc) AS last_checked_in_at, reader_profiles.*, {strLoggedInFullName}"
            Else
                sWhere = $"readers.*, (SELECT user_id FROM reader_activities WHERE reader_id=readers.id AND logged_out_at IS NULL LIMIT 1) as current_user_id, (SELECT ra.updated_at FROM reader_activities ra WHERE ra.reader_id=readers.id AND logged_out_at IS NULL ORDER BY logged_out_at Desc LIMIT 1) AS last_checked_in_at, reader_profiles.*, {strLoggedInFullName}"
            End If


            ' Because of the inner join, readers without a matching reader_profiles row never
            ' reach the tree.
            sReaderSQL = $"SELECT {sWhere} FROM readers  " &
                         "INNER JOIN reader_profiles On reader_profiles.id = readers.profile_id  " &
                         "WHERE readers.deleted_at Is NULL"

            dtReaders = GetDataRowsBySQL(sReaderSQL, connReadOnly)

            ' With no top-level zones the method returns at once, leaving only the root node with
            ' empty text. Sub-zones are not shown in that case either.
            If dtZones Is Nothing OrElse dtZones.Count <= 0 Then
                Exit Sub
            End If

            'First create the nodes for the top level zones and the doors within
            For Each objZone In dtZones
                ' Outside zones are skipped, so their occupancy never counts toward iTotal.
                If Not CBool(objZone("zone_outside")) Then
                    iNumOccupancyInZone = NullToInteger(objZone("zone_occupancy"), 0)
                    iTotal += iNumOccupancyInZone

                    tnNewZoneNodeTopLevel = New TreeNode("", 0, 0)
                    ' The zone id in Tag is what FindNodeByTypeAndTag later matches against a
                    ' sub-zone's parent_zone_id.
                    tnNewZoneNodeTopLevel.Tag = objZone!id

                    Call AddDoorNodesToZoneNode(dtDoors, dtReaders, tnNewZoneNodeTopLevel, CInt(objZone("id")), connReadOnly)

                    tnNewZoneNodeTopLevel.Text = NullToString(objZone!name, "") & " (" & iNumOccupancyInZone & ")"
                    g_EquipmentTreeNode.Nodes.Add(tnNewZoneNodeTopLevel)
                End If
            Next

            'Then iterate though the zones and add the child zones to the parent
            iZoneIndex = 0
            ' The loop sweeps the sub-zone rows again and again. A row is removed once its parent
            ' node exists or if it is an outside zone; otherwise the index moves past it. This
            ' lets a child sorted before its parent wait until the parent is placed. Example: rows
            ' [C (parent B), B (parent A, top level)]. C is skipped, B is added and removed, the
            ' index wraps to 0, and C is then placed under B.
            Do While dtZonesSub.Count > 0
                objZone = dtZonesSub(iZoneIndex)
                If Not CBool(objZone("zone_outside")) Then
                    ' parent_zone_id is converted to a string so it can be matched against node
                    ' tags.
                    objTopLevel = FindNodeByTypeAndTag(g_EquipmentTreeNode, TREEVIEW_NODE.ZONE, CStr(objZone("parent_zone_id")))
                    If objTopLevel Is Nothing Then
                        iZoneIndex += 1
                    Else
                        iNumOccupancyInZone = NullToInteger(objZone("zone_occupancy"), 0)
                        iTotal += iNumOccupancyInZone
                        tnNewZoneNode = New TreeNode(NullToString(objZone!name, "") & " (" & iNumOccupancyInZone & ")", 0, 0)
                        tnNewZoneNode.Tag = objZone!id
                        objTopLevel.Nodes.Add(tnNewZoneNode)
                        Call AddDoorNodesToZoneNode(dtDoors, dtReaders, tnNewZoneNode, CInt(objZone("id")), connReadOnly)

                        ' Removing the row shifts the next row into iZoneIndex, so the index is
                        ' deliberately left unchanged here.
                        dtZonesSub.RemoveAt(iZoneIndex)
                    End If
                Else
                    dtZonesSub.RemoveAt(iZoneIndex)
                End If
                ' The index wraps to 0 when it runs past the end, which starts the next sweep.
                If iZoneIndex >= dtZonesSub.Count Then iZoneIndex = 0
            Loop


            ' iTotal is the sum of occupancy over every non-outside zone that was placed, both
            ' top-level zones and sub-zones.
            g_EquipmentTreeNode.Text = "All " & g_Settings.NCPluralZone & " (" & iTotal & ")"
            g_EquipmentTreeNode.Expand()
            ' The root, the top-level zones and their direct children are expanded. Deeper levels
            ' stay collapsed.
            For Each tnNode As TreeNode In g_EquipmentTreeNode.Nodes
                tnNode.Expand()
                For Each tnChildNode As TreeNode In tnNode.Nodes
                    tnChildNode.Expand()
                Next
            Next

            ' The flag is raised only while the previous highlighted node is reselected, so code
            ' that checks it can treat the resulting selection change as part of the reload.
            m_bReloadingTreeView = True
            Me.trvZonesDoors.SelectedNode = FindHighlightedMainNode()
            m_bReloadingTreeView = False

        Catch ex As Exception
            MsgBox(GetLocalizedResource("frmMain_3635_Error_loading_zonesdoors__") & ex.Message)
        Finally
            If connReadOnly IsNot Nothing Then
                If connReadOnly.State = ConnectionState.Open Then
                    connReadOnly.Close()
                End If
                connReadOnly.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A door is added under each zone that matches either its zone_1_id or its zone_2_id, so a
    ''' door joining two zones appears under both. Under a door, only readers that currently have a
    ''' logged-in user are listed. Image indices 1 and 2 mark door and reader nodes.
    ''' </summary>
    Private Sub AddDoorNodesToZoneNode(ByVal doorRows As DataRowCollection, ByVal readerRows As DataRowCollection, ByRef tnZoneNode As TreeNode, ByVal iZoneID As Integer, conn As DbConnection)
        Dim objDoor As DataRow
        Dim tnDoorNode As TreeNode
        Dim tnReaderNode As TreeNode
        Dim objReader As DataRow
        Dim iInactivityTimeout As Integer
        Dim iMinutes As Integer
        Dim fSpan As TimeSpan
        Dim strName As String
        Dim strTootltip As String

        'Iterate through the doors and if they are controlled by this zone, assign the door node to this zone
        For Each objDoor In doorRows
            ' Null zone ids default to -1 so they do not match the zone being filled.
            If (NullToInteger(objDoor!zone_1_id, -1) = iZoneID OrElse NullToInteger(objDoor!zone_2_id, -1) = iZoneID) Then
                tnDoorNode = New TreeNode(NullToString(objDoor!name, ""), 1, 1)
                tnDoorNode.Tag = objDoor!id
                tnZoneNode.Nodes.Add(tnDoorNode)

                If readerRows IsNot Nothing AndAlso readerRows.Count > 0 Then
                    For Each objReader In readerRows
                        ' Both sides are compared as strings. A null current_user_id becomes "",
                        ' which skips readers that have no open session.
                        If objReader("door_id").ToString.Equals(objDoor("id").ToString) AndAlso Not objReader("current_user_id").ToString.Equals("") Then
                            tnReaderNode = New TreeNode(NullToString(objReader!name, ""), 2, 2)
                            tnReaderNode.Tag = objReader!id
                            ' inactivity_time is read per reader over the shared connection. A
                            ' value of 0 turns off the idle marking.
                            iInactivityTimeout = CInt(GetReaderSetting(CInt(objReader!id), "inactivity_time", conn, Nothing))
                            If objReader("last_checked_in_at").ToString() <> "" And iInactivityTimeout <> 0 Then
                                'Mark the reader when it has been idle for at least the inactivity timeout (in minutes)
                                fSpan = UtcNowForDBInsert().Subtract(objReader("last_checked_in_at"))
                                ' Idle time is counted in whole minutes and seconds are ignored.
                                ' Example: a span of 1 day, 2 h and 5 min gives (2+24)*60+5 = 1565
                                ' minutes, which is at least a 30-minute timeout, so the reader is
                                ' shown in red.
                                If (fSpan.Hours + fSpan.Days * 24) * 60 + fSpan.Minutes >= iInactivityTimeout Then
                                    tnReaderNode.ForeColor = Color.Red
                                End If

                            End If

                            ' The tooltip stays empty when the subquery found no logged-in user
                            ' name.
                            strName = NullToString(objReader!logged_in_user_name, "")
                            strTootltip = ""
                            If Not String.IsNullOrEmpty(strName) Then
                                strTootltip = GetLocalizedResource("frmMain_2078_Logged_In_") & strName
                            End If

                            tnReaderNode.ToolTipText = strTootltip

                            tnDoorNode.Nodes.Add(tnReaderNode)


                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The grid is expected to hold five columns in this order: user, badge, image, timestamp and
    ''' reader. dMoreRecentThan is converted to UTC before the query is built. Reading stops early
    ''' if AddSingleRecordToMusterGrid returns False.
    ''' </summary>
    Public Sub LoadMusterDataGrid(ByVal dgv As DataGridView, ByVal dMoreRecentThan As Date, Optional ByVal sWhere As String = "", Optional ByVal iRecordLimit As Integer = 200, Optional bShowImages As Boolean = False)

        Dim sSQL As String, oXD As Object, avValues() As Object
        Dim connReadOnly As DbConnection = Nothing
        Dim rgdrActivity As DbDataReader = Nothing
        Dim dbComm As DbCommand = Nothing, iInitialRows As Integer = 0

        Try
            Dim iFirstDisplayedScrollingRowIndex As Integer
            If dgv.Rows IsNot Nothing Then
                ' The row count before clearing is kept so the restored scroll position and
                ' selection can be offset by the change in row count.
                iInitialRows = dgv.Rows.Count
            End If

            connReadOnly = NewDBConnection($"{g_sConn}{ReadOnlyString()}", DB_TYPES.NOT_SET_YET)
            connReadOnly.Open()

            sSQL = GetMusterActivitySQL(sWhere, dMoreRecentThan.ToUniversalTime, iRecordLimit, My.Settings.SelectedMusteringGroup, bShowImages)

            ' The position must be saved before Rows.Clear below, which would otherwise reset it.
            Call StoreDataGridScrollPosition(dgv)

            dbComm = NewDbCommand(sSQL, connReadOnly)
            rgdrActivity = dbComm.ExecuteReader()

            dgv.Rows.Clear()
            ' Five slots (0 to 4), one per column, are reused for every row read.
            ReDim avValues(4)

            dgv.Columns(0).HeaderText = g_Settings.NCUser
            dgv.Columns(1).HeaderText = GetLocalizedResource("frmMain_2994_Badge_")
            dgv.Columns(2).HeaderText = g_Settings.NCUser & GetLocalizedResource("frmMain_3890__Image")
            dgv.Columns(2).Visible = bShowImages
            dgv.Columns(3).HeaderText = GetLocalizedResource("frmMain_3892_Time_Stamp")
            dgv.Columns(4).HeaderText = GetLocalizedResource("frmMain_3004_Reader")

            If rgdrActivity.HasRows Then
                Do While rgdrActivity.Read()

                    ' The user column is looked up by the configured user noun, so the muster
                    ' query must alias its user column with that same text.
                    avValues(0) = NullToString(rgdrActivity(g_Settings.NCUser), "")
                    avValues(1) = NullToString(rgdrActivity("badge_no"), "")

                    ' Users without a thumbnail get a blank face placeholder image.
                    If rgdrActivity("tiny") Is DBNull.Value Then
                        avValues(2) = My.Resources.small_blank_face
                    Else
                        avValues(2) = rgdrActivity("tiny")
                    End If

                    ' Timestamps are converted from UTC to local time and formatted. If the
                    ' conversion fails, the raw value is shown as text instead.
                    Try
                        Dim dTimestamp As Date = NullToDate(rgdrActivity("timestamp"))
                        avValues(3) = Format(dTimestamp.ToLocalTime, g_Settings.TimestampDisplayFormat)
                    Catch
                        avValues(3) = NullToString(rgdrActivity("timestamp"), "")
                    End Try

                    avValues(4) = NullToString(rgdrActivity("Reader"), "")

                    If AddSingleRecordToMusterGrid(dgv, avValues) = False Then
                        Exit Do
                    End If

                Loop

                dgv.Refresh()

                rgdrActivity.Close()


                ' Saved indices are shifted by the net change in row count. Example: with 50 rows
                ' before and 53 after, a saved first displayed index of 10 becomes 13.
                ReStoreDataGridScrollPosition(dgv, dgv.Rows.Count - iInitialRows)

            End If

        Catch ex As Exception
            MsgBox(GetLocalizedResource("frmMain_3928_Failed_to_retrieve_activity_history_from_database_") & ex.Message)
        Finally
            ' The grid is made visible again even when loading fails.
            dgv.Visible = True
            CloseCmdAndConn(dbComm, connReadOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Snapshots are keyed by the grid's Name, so grids sharing a name overwrite each other's
    ''' entry. The lock guards the shared hashtable.
    ''' </summary>
    Private Sub StoreDataGridScrollPosition(ByVal dgv As DataGridView)
        Dim sInfo As ScrollingInfo

        sInfo = New ScrollingInfo(dgv.FirstDisplayedScrollingRowIndex, dgv.SelectedRows)

        SyncLock m_htScrollingIndexes.SyncRoot
            m_htScrollingIndexes(dgv.Name) = sInfo
        End SyncLock

    End Sub

    ''' <summary>
    ''' Nothing is restored when no snapshot exists for this grid name. Saved row indices are
    ''' shifted by iNumInserted, and selections that fall outside the current rows are dropped.
    ''' </summary>
    Private Sub ReStoreDataGridScrollPosition(ByVal dgv As DataGridView, ByVal iNumInserted As Integer)
        Dim sInfo As ScrollingInfo = Nothing

        SyncLock m_htScrollingIndexes.SyncRoot
            If m_htScrollingIndexes.ContainsKey(dgv.Name) Then
                sInfo = CType(m_htScrollingIndexes(dgv.Name), ScrollingInfo)
            End If
        End SyncLock

        If sInfo IsNot Nothing Then
            ' The first displayed row is applied only when the shifted index is not negative.
            If sInfo.FirstDisplayedScrollingIndex + iNumInserted >= 0 Then
                dgv.FirstDisplayedScrollingRowIndex = sInfo.FirstDisplayedScrollingIndex + iNumInserted
            End If

            ' The selection is cleared in both branches, so only the saved rows end up selected.
            If sInfo.SelectedRows.Count <= 0 Then
                dgv.ClearSelection()
            Else
                dgv.ClearSelection()
                For Each iIndex As Integer In sInfo.SelectedRows
                    If iIndex + iNumInserted < dgv.Rows.Count And iIndex + iNumInserted >= 0 Then
                        dgv.Rows(iIndex + iNumInserted).Selected = True
                    End If
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' If conn is Nothing, a read-only connection is opened here and then closed, disposed and set
    ''' back to Nothing. A connection supplied by the caller is left open. The WHERE clause comes
    ''' from the selected tree node and the filter text. Column 7 shows whether entry was granted,
    ''' and column 8 is hidden.
    ''' </summary>
    Public Sub LoadDataGrid(ByVal tnSelectedNode As TreeNode, ByVal dgv As DataGridView, ByVal dMoreRecentThan As Date, ByVal sFilterText As String, ByVal iRecordLimit As Integer, bShowImages As Boolean, Optional bLoading As Boolean = False, Optional ByRef conn As DbConnection = Nothing)

        Dim oXD As Object, dtActivities As DataTable = Nothing
        Dim bFound As Boolean, iRow As Integer, iInitialRows As Integer = 0, bConfirmRunning As Boolean = False
        Dim bConnCleanup As Boolean = False

        Dim dr As DataRow = Nothing
        Dim rdr As DbDataReader = Nothing
        Dim cmd As DbCommand = Nothing


        Try
            Dim iCurrentScrollIndex As Integer
            If conn Is Nothing Then
                bConnCleanup = True
                conn = NewDBConnection($"{g_sConn}{ReadOnlyString()}", DB_TYPES.NOT_SET_YET)
                conn.Open()
            End If

            iInitialRows = dgv.Rows.Count
            Call StoreDataGridScrollPosition(dgv)

            ' The command is run before the rows are cleared, so a failing query leaves the old
            ' rows in place.
            cmd = NewDbCommand(GetActivitySQLForMainView(CreateWhereSQLForFilteredAct(tnSelectedNode, sFilterText), dMoreRecentThan, iRecordLimit), conn)
            rdr = cmd.ExecuteReader()

            dgv.Rows.Clear()

            dgv.Columns(0).HeaderText = g_Settings.NCUser
            dgv.Columns(0).DataPropertyName = "user_name"
            dgv.Columns(1).HeaderText = g_Settings.NCUser & GetLocalizedResource("frmMain_3890__Image")
            dgv.Columns(1).DataPropertyName = "tiny"
            dgv.Columns(1).Visible = bShowImages
            dgv.Columns(2).HeaderText = GetLocalizedResource("frmMain_3892_Time_Stamp")
            dgv.Columns(2).DataPropertyName = "timestamp"
            dgv.Columns(3).HeaderText = GetLocalizedResource("frmMain_4041_Start_") & g_Settings.NCZone & ""
            dgv.Columns(3).DataPropertyName = "zone_start_name"
            dgv.Columns(4).HeaderText = GetLocalizedResource("frmMain_4042_End_") & g_Settings.NCZone & ""
            dgv.Columns(4).DataPropertyName = "zone_end_name"

            dgv.Columns(5).HeaderText = g_Settings.NCDoor
            dgv.Columns(5).DataPropertyName = "door_name"

            dgv.Columns(6).Visible = True
            dgv.Columns(6).HeaderText = GetLocalizedResource("frmMain_3004_Reader")
            dgv.Columns(6).DataPropertyName = "reader_name"

            dgv.Columns(7).HeaderText = GetLocalizedResource("frmMain_4046_Entry_Granted")
            dgv.Columns(7).Visible = True

            dgv.Columns(8).Visible = False

            If rdr.HasRows Then
                Do While rdr.Read()

                    Dim badgeActivity As New BadgeActivityData
                    badgeActivity.user_name = NullToString(rdr("user_name"), "")
                    Dim tmpActivityImageArray As Byte() = Nothing
                    ' The placeholder is converted to bytes so that AddSingleRecordToGrid always
                    ' receives an image byte array.
                    If rdr("tiny") Is DBNull.Value Then
                        tmpActivityImageArray = modImageProcessing.ImageToByteArray(My.Resources.small_blank_face)
                    Else
                        tmpActivityImageArray = rdr("tiny")
                    End If

                    ' If the timestamp cannot be converted, the field keeps its default value and
                    ' the row is still added.
                    Try
                        badgeActivity.timestamp = NullToDate(rdr("timestamp"))
                    Catch
                    End Try

                    badgeActivity.zone_start_name = NullToString(rdr("zone_start_name"), "")
                    badgeActivity.badge_no = NullToString(rdr("badge_no"), "")
                    badgeActivity.zone_end_name = NullToString(rdr("zone_end_name"), "")
                    badgeActivity.door_name = NullToString(rdr("door_name"), "")
                    badgeActivity.reader_name = NullToString(rdr("reader_name"), "")
                    ' entry_granted is True only when the Granted value's text is exactly "True".
                    ' The same text is also copied into notes.
                    badgeActivity.entry_granted = NullToString(rdr("Granted"), "") = "True"
                    ' user_id comes from the id column and is -1 when that column is null.
                    badgeActivity.user_id = NullToInteger(rdr("id"), -1)
                    badgeActivity.notes = NullToString(rdr("Granted"), "")

                    ' Reading stops at the first row that AddSingleRecordToGrid refuses.
                    If AddSingleRecordToGrid(dgv, badgeActivity, False, False, conn, tmpActivityImageArray) = False Then
                        Exit Do
                    End If

                Loop

                ' The offset is 0 here, so saved indices are reapplied unchanged.
                Call ReStoreDataGridScrollPosition(dgv, 0)
                dgv.Refresh()
                rdr.Close()

            End If

        Catch ex As Exception
            MsgBox(GetLocalizedResource("frmMain_3928_Failed_to_retrieve_activity_history_from_database_") & ex.Message)
        Finally
            dgv.Visible = True
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then
                rdr.Close()
            End If
            ' Only a connection opened by this method is disposed.
            If bConnCleanup AndAlso conn IsNot Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If

            If cmd IsNot Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The images checkbox decides which refresh runs: the list view when it is checked, otherwise
    ''' the data grid.
    ''' </summary>
    Private Sub UpdateUsersTimeInside()
        If chkShowImagesFilteredAct.Checked Then
            Call UpdateUsersTimeInside_ListView(False)
        Else
            Call UpdateUsersTimeInside_DataGridView()
        End If
    End Sub

End Class
