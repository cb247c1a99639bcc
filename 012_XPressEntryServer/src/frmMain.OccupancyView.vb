' Loads the users who currently have an occupancy record, limited to the zones under the selected
' tree node and to the filter, and shows them either as list view items or as data grid rows. One
' SQL query joins users, their occupancy, current zone and company, and picks each user's latest
' badge number. The row loop builds the display for whichever view is chosen. In list view mode it
' also refills m_LastSeenDictionary and runs a query per user for global user-defined fields.
' After filling either view, it calls the matching time-inside update.
Imports XPressEntryServer.modXPressEntryServer
Imports XPressEntry.modCommon
Imports XPressEntry.modAPICommon
Imports XPressEntryServer.sensor
Imports XPressEntryServer.reader
Imports Ralvaria.Models
Imports XPressEntry.cSettingsVariables
Imports System.Threading.Tasks
Imports Ralvaria.Forms
Imports System.Security.Cryptography
Imports XPressEntry
Imports XPressEntry.modReportsBrowser
Imports Transitions
Imports DataManagerBase
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Utilities
Imports XPressEntryAPIServiceInterface

Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase

    Private Enum USERS_ZONES_COLS
        NAME = 0
        ZONE_ID = 1
        ID = 2
        TIMEZONE_NAME = 3
        TIMEZONE_ID = 4
    End Enum

    Public Delegate Sub ReaderDoorChangeDelegate(ByVal rdr As Ralvaria.Models.ReaderData)
    Private Delegate Sub RefreshZoneOccupanciesDelegate()
    Public Delegate Sub RunReportMenuDelegate()
    Public Delegate Sub RunUpdateDisplayAsyncDelegate(ByVal bForceUpdate As Boolean)
    Private Delegate Sub ServerLogActivityDelegate(ByVal lstLM As List(Of Ralvaria.Utilities.Logging.LogEntry))
    Public Delegate Sub SettingsChangedDelegate(ByVal settings As XPressEntry.cSettingsVariables)
    Private Delegate Sub ZoneOccupanciesChangedDelegate()

    ''' <summary>
    ''' loads the occupancy listview wih users who are currently in the system
    ''' </summary>
    Public Async Function LoadOccupancyView(
                            ByVal bListView As Boolean,
                            ByVal tnSelectedNode As TreeNode,
                            ByVal iNodeImgIndex As Integer,
                            ByVal sFilter As String,
                            ByVal iLimit As Integer,
                            ByVal conn As System.Data.Common.DbConnection) As Task
        ' Starts from the global connection type, but a concrete SQLite or SQL Server connection
        ' overrides it; any other DbConnection type keeps the global value.
        Dim dbType As DB_TYPES = modDatabase.g_iConnType
        If Not conn Is Nothing Then
            If TypeOf conn Is SQLite.SQLiteConnection Then
                dbType = DB_TYPES.DB_SQLITE
            ElseIf TypeOf conn Is SqlClient.SqlConnection Then
                dbType = DB_TYPES.DB_SQLSERVER
            End If
        End If
        Dim lstZoneIds As New List(Of Integer)
        ' The selected node and its sub-zones are collected first, because the WHERE text is built
        ' from that zone id list and the filter. When that text is empty, no WHERE clause is added
        ' and every occupancy row qualifies.
        GetListOfSubZones(tnSelectedNode, lstZoneIds)
        Dim sZoneIDWhere As String = GetFilteredActWhereStatement(lstZoneIds, sFilter)
        Dim sWhere As String = ""

        If Not String.IsNullOrEmpty(sZoneIDWhere) Then
            sWhere = " WHERE " & sZoneIDWhere & " "
        End If

        Dim sLimit As String = ""
        Dim sTopRows As String = ""
        ' A row cap of zero or less means no cap. With iLimit = 50, SQL Server gets "SELECT TOP 50
        ' ..." at the front, and other databases get " LIMIT 50 " after the ORDER BY.
        If iLimit > 0 Then
            If dbType = DB_TYPES.DB_SQLSERVER Then
                sTopRows = " TOP " & iLimit & " "
            Else
                sLimit = " LIMIT " & iLimit & " "
            End If
        End If
        Dim sBadgeNoField As String = ""
        If dbType = DB_TYPES.DB_SQLSERVER Then
            ' A correlated subquery picks the badge number from the user's newest non-deleted
            ' badge activity. It yields null when there is none.
            sBadgeNoField = " (select TOP 1 badge_no from badge_activities where user_id=users.id and deleted_at IS NULL order by timestamp DESC) as badge_no,"
        Else
            sBadgeNoField = " (select badge_no from badge_activities where user_id=users.id and deleted_at IS NULL order by timestamp DESC LIMIT 1) as badge_no,"
        End If
        ' The INNER JOIN keeps only users with an occupancy row. The LEFT JOINs keep users with no
        ' zone or company, whose names come back null. Because ordering comes before the cap, a
        ' capped load keeps the most recent zone entries.
        Dim sSQL As String = "SELECT " & sTopRows & "users.id, users.id as user_id," & sBadgeNoField & modDatabase.GetSQLForFullName() & " as name, current_zone_timestamp, last_seen_timestamp, zones.name as current_zone, " &
             " companies.name as company_name " &
             "  from users " &
             " INNER JOIN user_occupancy on user_occupancy.id=users.id " &
             " LEFT JOIN zones on user_occupancy.current_zone_id= zones.id " &
             " LEFT JOIN companies on companies.id = users.company_id " &
             sWhere & " ORDER BY user_occupancy.current_zone_timestamp DESC " & sLimit
        ' If no table comes back, rows stays Nothing. Both views are then cleared and left empty.
        Dim dt As DataTable = modDatabase.GetDataTableBySQL(sSQL, conn, Nothing, "")
        Dim rows As DataRowCollection = Nothing
        If Not dt Is Nothing Then
            rows = dt.Rows
        End If

        If bListView = True Then
            Dim iIconIndex As Integer = 0
            Try
                ' BeginUpdate is matched by EndUpdate in the Finally block, so the list repaints
                ' even when loading fails.
                lsvFilteredAct.BeginUpdate()
                lsvFilteredAct.Items.Clear()
                ' The dictionary is rebuilt alongside the list so that users who have left do not
                ' keep stale last-seen times.
                m_LastSeenDictionary.Clear()
                ' The inner handler reports a row-loading error but keeps any items already added.
                ' The time-inside update below still runs for them.
                Try
                    If Not rows Is Nothing Then
                        Dim dtUDFs = modDatabase.GetDataTableBySQL("SELECT id FROM udfs WHERE show_globally <> 0 ", conn, Nothing, "")
                        ' The comma list, for example "3,7," for ids 3 and 7, is only tested for
                        ' emptiness below. That test skips the per-user field query when no field
                        ' is shown globally.
                        Dim strGlobalUDFIDs As String = ""
                        For Each udfRow As DataRow In dtUDFs.Rows
                            If Not String.IsNullOrEmpty(NullToString(udfRow.Item("id"), "")) Then
                                strGlobalUDFIDs &= NullToString(udfRow.Item("id"), "") & ","
                            End If
                        Next

                        Dim sUserIdentifier As Integer
                        For iRow As Integer = 0 To rows.Count - 1
                            Dim lastSeen As Date
                            If rows(iRow).Item("id") IsNot DBNull.Value Then
                                ' Gets the user's picture into ilsFilteredAct and returns its
                                ' index for the item icon.
                                iIconIndex = FillImageListFromDB(rows(iRow).Item("id"), Me.ilsFilteredAct, conn, Nothing)
                                ' Mid with start 1 and length 35 cuts each piece of display text
                                ' to its first 35 characters.
                                Dim lsvItem As New ListViewItem(Mid(rows(iRow).Item("name"), 1, 35), iIconIndex)
                                lsvItem.Name = rows(iRow).Item("id").ToString
                                lastSeen = NullToDate(rows(iRow).Item("last_seen_timestamp"))
                                Dim lastZone = NullToDate(rows(iRow).Item("current_zone_timestamp"))
                                Dim lstItem As New System.Windows.Forms.ListViewItem.ListViewSubItem
                                ' Keeps the unformatted entry time on the subitem, next to its
                                ' formatted text.
                                lstItem.Tag = lastZone
                                ' ToLocalTime treats a value of unspecified kind as UTC before it
                                ' is formatted with the configured display pattern.
                                lstItem.Text = Mid(GetLocalizedResource("frmMain_4297_Entered_") & Format(lastZone.ToLocalTime, g_Settings.TimestampDisplayFormat), 1, 35)
                                lsvItem.SubItems.Add(lstItem)

                                If g_Settings.DisplayTimeSinceLastSeenTimestamp Then
                                    Dim lst1Item As New System.Windows.Forms.ListViewItem.ListViewSubItem
                                    lst1Item.Text = Mid(GetLocalizedResource("frmMain_4297_Last_Seen_") & Format(lastSeen.ToLocalTime, g_Settings.TimestampDisplayFormat), 1, 35)
                                    lsvItem.SubItems.Add(lst1Item)
                                End If

                                ' Badge, company and zone subitems are added only when they have a
                                ' value. Their positions therefore differ from user to user, and
                                ' code must not read them by fixed index.
                                If NullToString(rows(iRow).Item("badge_no"), "") <> "" Then
                                    lsvItem.SubItems.Add(Mid(GetLocalizedResource("frmMain_4289_Badge__") & NullToString(rows(iRow).Item("badge_no"), ""), 1, 35))
                                End If
                                If NullToString(rows(iRow).Item("company_name"), "") <> "" Then
                                    lsvItem.SubItems.Add(Mid(GetLocalizedResource("frmMain_4290_Company_") & NullToString(rows(iRow).Item("company_name"), ""), 1, 35))
                                End If
                                If NullToString(rows(iRow).Item("current_zone"), "") <> "" Then
                                    lsvItem.SubItems.Add(Mid(g_Settings.NCZone & ": " & NullToString(rows(iRow).Item("current_zone"), ""), 1, 35))
                                End If

                                '--------------------------------------------------------------------------------------------
                                'Adding all user's global UDFs to the listview
                                If Not String.IsNullOrEmpty(strGlobalUDFIDs) Then
                                    ' One query runs per user. The uu.user_id condition drops udf
                                    ' rows that have no matching users_udfs row, so only fields
                                    ' this user has set are returned.
                                    Dim sUserUDFSql As String = "SELECT uu.value, udfs.name FROM udfs LEFT JOIN users_udfs uu ON uu.udf_id = udfs.id" &
                                        " WHERE udfs.deleted_at IS NULL AND uu.deleted_at IS NULL AND udfs.show_globally <> 0 AND uu.user_id = " &
                                        CStr(NullToInteger(rows(iRow).Item("id"), -1))
                                    Dim dtUserUDFs = modDatabase.GetDataTableBySQL(sUserUDFSql, conn, Nothing, "")
                                    If Not dtUserUDFs Is Nothing AndAlso dtUserUDFs.Rows.Count > 0 Then
                                        For Each udf As DataRow In dtUserUDFs.Rows
                                            Dim sUDFName As String = NullToString(udf.Item("name"), "")
                                            Dim sUDFValue As String = NullToString(udf.Item("value"), "")
                                            ' Empty values are skipped. These subitems are not cut
                                            ' to 35 characters.
                                            If Not String.IsNullOrEmpty(sUDFValue) Then
                                                lsvItem.SubItems.Add(sUDFName & ": " & sUDFValue)
                                            End If
                                        Next
                                    End If
                                End If
                                '--------------------------------------------------------------------------------------------
                                sUserIdentifier = NullToInteger(rows(iRow).Item("id"), -1)
                                ' The integer user id goes on the item's Tag and serves as the
                                ' dictionary key. A repeated id overwrites the earlier last-seen
                                ' time.
                                lsvItem.Tag = sUserIdentifier
                                Me.m_LastSeenDictionary.AddOrUpdate(sUserIdentifier, lastSeen, Function(key, value) lastSeen)
                                lsvFilteredAct.Items.Add(lsvItem)
                            End If
                        Next
                    End If

                Catch ex As Exception
                    MsgBox(GetLocalizedResource("frmMain_4318_Error_Loading_ListView_") & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                End Try
                ' Elapsed-time text is refreshed only when at least one item was added.
                If lsvFilteredAct.Items.Count > 0 Then
                    UpdateUsersTimeInside_ListView(True)
                End If
            Catch ex As Exception
                If Err.Number = 52 Then
                    'most likely the database picture field is corrupt.  Flag a message to user
                    MsgBox(GetLocalizedResource("frmMain_3243_Database_picture_field_is_corruptImages_can_not_display_For_support_contactRalvaria_at_wwwRalvariacom"), MsgBoxStyle.OkOnly, Nothing)
                Else
                    MsgBox(GetLocalizedResource("frmMain_3141_Error_Loading_Records_") & ex.Message & vbNewLine & GetLocalizedResource("frmMain_3142_For_support_contact_Ralvaria_at_wwwRalvariacom"), MsgBoxStyle.OkOnly, Nothing)
                End If
            Finally
                lsvFilteredAct.EndUpdate()
            End Try
        Else
            Try
                Dim iRow As Integer
                ' The row count is taken before clearing so the scroll restore below can shift by
                ' the change in rows.
                Dim iCount As Integer = dgvFilteredAct.Rows.Count
                StoreDataGridScrollPosition(dgvFilteredAct)
                With dgvFilteredAct
                    .SuspendLayout()
                    .Rows.Clear()
                    ' Headers are reset on every load because the same grid columns are relabelled
                    ' here for occupancy. Columns 7 and 8 are hidden, and column 6 is shown.
                    .Columns(0).HeaderText = g_Settings.NCUser
                    .Columns(2).HeaderText = GetLocalizedResource("frmMain_4346_Badge")
                    .Columns(3).HeaderText = GetLocalizedResource("frmMain_1274_Company")
                    .Columns(4).HeaderText = g_Settings.NCZone
                    .Columns(5).HeaderText = GetLocalizedResource("frmMain_4185_Time_Entered")
                    .Columns(6).HeaderText = GetLocalizedResource("frmMain_4351_Time_in_Zone")
                    .Columns(6).Visible = True
                    .Columns(7).Visible = False
                    .Columns(8).Visible = False
                    If Not rows Is Nothing Then
                        For iRow = 0 To rows.Count - 1
                            If rows(iRow).Item("id") IsNot DBNull.Value Then
                                Dim nr As New DataGridViewRow()
                                nr.CreateCells(Me.dgvFilteredAct)
                                ' ToString turns null name, badge, company and zone values into
                                ' empty text instead of failing.
                                nr.Cells(0).Value = rows(iRow).Item("name").ToString
                                nr.Cells(1).Value = Nothing
                                nr.Cells(2).Value = rows(iRow).Item("badge_no").ToString
                                nr.Cells(3).Value = rows(iRow).Item("company_name").ToString
                                nr.Cells(4).Value = rows(iRow).Item("current_zone").ToString
                                ' The cell Tag keeps the raw entry time, and the cell Value holds
                                ' the local formatted form. Column 6 is not set in this loop.
                                nr.Cells(5).Tag = NullToDate(rows(iRow).Item("current_zone_timestamp"))
                                nr.Cells(5).Value = Format(Date.Parse(nr.Cells(5).Tag).ToLocalTime, g_Settings.TimestampDisplayFormat)
                                ' The hidden column 8 carries the user id for each row.
                                nr.Cells(8).Value = rows(iRow).Item("id").ToString
                                .Rows.Add(nr)
                            End If
                        Next
                    End If
                    ' Runs after all rows are added so that each new row gets its time-in-zone
                    ' value.
                    UpdateUsersTimeInside_DataGridView()
                    ' For example, 10 rows before and 12 after passes 2, so the restored scroll
                    ' position accounts for the added rows.
                    ReStoreDataGridScrollPosition(dgvFilteredAct, dgvFilteredAct.Rows.Count - iCount)
                    .Refresh()
                    .ResumeLayout()
                End With

            Catch ex As Exception
                ' Any failure while filling the grid is reported in a message box instead of being
                ' raised to the caller.
                MsgBox(GetLocalizedResource("frmMain_4401_Failed_to_retrieve_occupancy_records_") & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            End Try
        End If
    End Function

End Class
