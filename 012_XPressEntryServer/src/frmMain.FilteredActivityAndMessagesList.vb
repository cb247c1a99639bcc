Imports System.ComponentModel
Imports System.Data.Common
Imports System.Linq.Expressions
Imports AForge.Video.DirectShow
Imports DataManagerBase.DBConnectionManager
Imports Morpho
Imports Suprema
Imports Ralvaria.Alerts
Imports Ralvaria.Controls
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Encryption
Imports Ralvaria.Forms
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports Twilio
Imports System.Data.SQLite
Imports System.Security.Permissions
Imports Ralvaria.RFID.MifareCardTools
Imports XPressEntryAPIServiceInterface
Imports XPressEntryAPIServiceInterface.API
Imports XPressEntryServer.modXpressEntry
Imports System.Data.DataTable
Imports System.Runtime.CompilerServices

Partial Public Class frmMain
    Inherits frmRTLBase



#Region "   Tab Control - Filtered Activity Tab"


    ''' <summary>
    ''' Refreshes the "time in zone" text, and optionally the last-seen text, of every item in
    ''' lsvFilteredAct. When bAddingTimeInZoneForFirstTime is True, an empty subitem is inserted
    ''' first so the time column exists. Each True call inserts one more subitem per item, so it
    ''' should be passed only once for a freshly loaded set of items.
    ''' </summary>
    Private Sub UpdateUsersTimeInside_ListView(Optional bAddingTimeInZoneForFirstTime As Boolean = False)
        'Depending on how many items in the ListView, this was causing a UI lag when updating every second.
        'By calling these, it significantly reduced the lag.

        lsvFilteredAct.SuspendLayout()

        ' Subitem 1 carries the entry time as UTC text in its Tag. The time text is written to
        ' subitem 2, or to subitem 3 when last-seen display is on, because last-seen then occupies
        ' subitem 2.
        For Each item As ListViewItem In lsvFilteredAct.Items    '3.0.6574.7 also show last in time
            If bAddingTimeInZoneForFirstTime Then
                If g_Settings.DisplayTimeSinceLastSeenTimestamp Then
                    ' With last-seen display on, index 2 is kept for the last-seen text, so the
                    ' new time subitem has to go one position further right.
                    item.SubItems.Insert(3, New ListViewItem.ListViewSubItem) 'insert in specific case where there is a last seen timestamp
                Else
                    item.SubItems.Insert(2, New ListViewItem.ListViewSubItem)
                End If
            End If

            If g_Settings.DisplayTimeSinceLastSeenTimestamp Then
                Dim dtLastSeen As Date

                ' The item Tag is converted to an integer key into m_LastSeenDictionary. The
                ' stored time is converted to local time, formatted, and the whole label is cut to
                ' 35 characters by Mid.
                dtLastSeen = m_LastSeenDictionary(CInt(item.Tag))
                item.SubItems(2).Text = Mid(GetLocalizedResource("frmMain_4297_Last_Seen_") + Format(dtLastSeen.ToLocalTime, g_Settings.TimestampDisplayFormat), 1, 35)
            End If

            Dim sDateText As String = item.SubItems(1).Tag
            ' Items whose Tag is empty or is not a parsable date are skipped, so they keep their
            ' previous text and back color.
            If sDateText <> "" AndAlso IsDate(sDateText) Then ' Label.Tag contains the date in UTC
                Dim dUTCLocal As DateTime = NullToDate(sDateText).ToLocalTime
                Dim tTimeDifference As TimeSpan = DateTime.Now.Subtract(dUTCLocal)
                ' The hour part is the total hours (Days * 24 + Hours), not wrapped at 24. For
                ' example, 1 day 2 h 5 min 9 s gives "26:05:09", and 100 hours or more simply
                ' prints more than two digits.
                Dim sElapsedTime As String = (tTimeDifference.Hours + (tTimeDifference.Days * 24)).ToString("00") + ":" + tTimeDifference.Minutes.ToString("0#") + ":" + tTimeDifference.Seconds.ToString("0#")

                If g_Settings.DisplayTimeSinceLastSeenTimestamp Then
                    item.SubItems(3).Text = GetLocalizedResource("frmMain_4154_Time_In_") + g_Settings.NCZone + ": " + sElapsedTime
                Else
                    item.SubItems(2).Text = GetLocalizedResource("frmMain_4154_Time_In_") + g_Settings.NCZone + ": " + sElapsedTime
                End If

                ' The tiers are tested from the third down to the first, so the highest matching
                ' tier wins. With durations 1, 4 and 8 hours and 5.5 hours elapsed, tier 3 fails
                ' and tier 2 matches. Below the first duration the color is left unchanged.
                If g_Settings.HighlightOccupants Then
                    If tTimeDifference.TotalHours >= g_Settings.OccupantHighlightDuration_3 Then
                        item.BackColor = g_Settings.OccupantHighlightColor_3
                    ElseIf tTimeDifference.TotalHours >= g_Settings.OccupantHighlightDuration_2 Then
                        item.BackColor = g_Settings.OccupantHighlightColor_2
                    ElseIf tTimeDifference.TotalHours >= g_Settings.OccupantHighlightDuration_1 Then
                        item.BackColor = g_Settings.OccupantHighlightColor_1
                    End If
                Else
                    item.BackColor = Color.Transparent
                End If

            End If
        Next

        ' Pairs with the SuspendLayout above so layout runs once after all items have been
        ' updated.
        lsvFilteredAct.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Grid counterpart of the list-view refresh. It locates the entry-time column by its localized
    ''' header text and writes the elapsed time into the column immediately to its right.
    ''' </summary>
    Private Sub UpdateUsersTimeInside_DataGridView()
        If dgvFilteredAct.RowCount > 0 Then

            'get time entered column
            Dim iTimeEnteredColIndex As Integer
            ' Every column is checked, so if several headers match, the last one wins. If none
            ' matches, the index stays 0 and the first column's Tag is read.
            For Each c As DataGridViewColumn In dgvFilteredAct.Columns
                If c.HeaderText = GetLocalizedResource("frmMain_4185_Time_Entered") Then
                    iTimeEnteredColIndex = c.Index
                End If
            Next


            Dim sDateText As String
            For Each row As DataGridViewRow In dgvFilteredAct.Rows
                ' The cell Tag holds the entry time as UTC text and is implicitly converted to
                ' String; a row with a Nothing Tag is skipped by the test below.
                sDateText = row.Cells(iTimeEnteredColIndex).Tag
                If sDateText IsNot Nothing AndAlso sDateText <> "" AndAlso IsDate(sDateText) Then ' Label.Tag contains the date in UTC
                    Dim dUTCLocal As DateTime = NullToDate(sDateText).ToLocalTime
                    Dim tTimeDifference As TimeSpan = DateTime.Now.Subtract(dUTCLocal)
                    Dim sElapsedTime As String = (tTimeDifference.Hours + (tTimeDifference.Days * 24)).ToString("00") + ":" + tTimeDifference.Minutes.ToString("0#") + ":" + tTimeDifference.Seconds.ToString("0#")
                    ' Writing to the neighbouring cell is wrapped so that a missing column or a
                    ' rejected value skips only that row instead of ending the loop.
                    Try
                        row.Cells(iTimeEnteredColIndex + 1).Value = sElapsedTime
                    Catch ex As Exception
                    End Try
                End If
            Next

        End If

    End Sub


    ''' <summary>
    ''' Runs the activity query for the node, filter text, cutoff time and row limit, then rebuilds
    ''' lsv with one item per row, each using an image loaded from the database. The function
    ''' returns LL_ACTIVITIES_EXIST only when at least one item was added. If conn is Nothing, a
    ''' connection is opened here and disposed in Finally; a connection passed in is left open for
    ''' the caller.
    ''' </summary>
    Public Function LoadFilteredActivityListView(ByVal tnSelectedNode As TreeNode, _
                                 ByRef lsv As ListView, _
                                 ByVal ils As ImageList, _
                                 ByVal dMoreRecentThan As DateTime, _
                                 ByVal sFilterText As String, _
                                 ByVal iRecordLimit As Integer, conn As DbConnection) As LIST_LOAD

        Dim iImageIndex As Integer = 0
        Dim dt As DataTable = Nothing
        Dim sSQL As String = ""
        Dim lvItem As ListViewItem
        Dim bCreatedDBConnection As Boolean = False
        Dim bReturn As LIST_LOAD = LIST_LOAD.LL_NO_ACTIVITIES_EXIST

        ' The SQL is built before the Try, so an exception while building it reaches the caller
        ' instead of showing a message box.
        sSQL = GetActivitySQLForMainView(CreateWhereSQLForFilteredAct(tnSelectedNode, sFilterText), dMoreRecentThan, iRecordLimit)

        Try

            If conn Is Nothing Then
                bCreatedDBConnection = True
                ' The connection string is g_sConn with ReadOnlyString() appended; this connection
                ' belongs to this call only.
                conn = NewDBConnection(g_sConn & ReadOnlyString(), DB_TYPES.NONE)
                conn.Open()
            End If

            dt = GetDataTableBySQL(sSQL, conn, Nothing, "")

            ' The list is cleared even when the query returns Nothing, so a failed query leaves it
            ' empty and the result stays LL_NO_ACTIVITIES_EXIST.
            lsv.Items.Clear()
            If dt IsNot Nothing Then
                'First clear and format the listbox
                lsv.BeginUpdate()
                lsv.SuspendLayout()
                ' The inner Finally calls EndUpdate and ResumeLayout, so the list is redrawn even
                ' if a row throws partway through.
                Try

                For Each row As DataRow In dt.Rows
                    ' Rows with a null id are dropped completely, because the id is needed both
                    ' for the image lookup and for the item Tag.
                    If row("id") IsNot DBNull.Value Then

                        ' The returned index points to the row's picture in ils and is used as the
                        ' item's image.
                        iImageIndex = FillImageListFromDB(row("id"), ils, conn, Nothing)

                        Dim sUserName As String = NullToString(row("user_name"), "")
                        lvItem = New ListViewItem(Mid(sUserName, 1, 35), iImageIndex)

                        Dim sTimeStamp As String = ""
                        Try
                            ' The value is turned into text, parsed, and converted to local time;
                            ' a parsed value with no zone is treated as UTC by ToLocalTime. If any
                            ' step throws, the raw column text is shown instead.
                            sTimeStamp = Format(Date.Parse(Format(row("timestamp"), "")).ToLocalTime, g_Settings.TimestampDisplayFormat)
                        Catch ex As Exception
                            sTimeStamp = NullToString(row("timestamp"), "")
                        End Try


                        ' The layout depends on image height. Height 50 gives three text lines of
                        ' two padded halves each, and height 100 gives one subitem per field. Any
                        ' other height leaves just the name. Each half is padded with 35 spaces
                        ' and then cut to 45 or 35 characters, so a 10-character door label
                        ' becomes 45 wide and the second half always starts at the same offset.
                        If ils.ImageSize.Height = 50 Then
                            Dim sPaddedText1 As String = Mid(String.Concat(NullToString(row("user_name"), ""), "                                   "), 1, 45)
                            Dim sPaddedText2 As String = Mid(String.Concat(sTimeStamp, "                                   "), 1, 35)
                            Dim sPaddedText3 As String = Mid(String.Concat(g_Settings.NCDoor, ": ", NullToString(row("door_name"), ""), "                                   "), 1, 45)
                            Dim sPaddedText4 As String = Mid(String.Concat(GetLocalizedResource("reader_colon"), NullToString(row("reader_name"), ""), "                                   "), 1, 35)
                            Dim sPaddedText5 As String = Mid(String.Concat(GetLocalizedResource("frmMain_4041_Start_"), g_Settings.NCZone, ": ", NullToString(row("zone_start_name"), ""), "                                   "), 1, 45)
                            Dim sPaddedText6 As String = Mid(String.Concat(GetLocalizedResource("frmMain_4042_End_"), g_Settings.NCZone, ": ", NullToString(row("zone_end_name"), ""), "                                   "), 1, 35)
                            ' This replaces the name-only item created above, keeping the same
                            ' image index. Its first line joins the padded name with the
                            ' timestamp.
                            lvItem = New ListViewItem(String.Concat(sPaddedText1, "  ", sPaddedText2), iImageIndex)
                            lvItem.SubItems.Add(String.Concat(sPaddedText3, "  ", sPaddedText4))
                            lvItem.SubItems.Add(String.Concat(sPaddedText5, "  ", sPaddedText6))
                        ElseIf ils.ImageSize.Height = 100 Then
                            lvItem.SubItems.Add(Mid(sTimeStamp, 1, 35))
                            lvItem.SubItems.Add(Mid(String.Concat(GetLocalizedResource("frmMain_4041_Start_"), g_Settings.NCZone, ": ", NullToString(row("zone_start_name"), "")), 1, 35))
                            lvItem.SubItems.Add(Mid(String.Concat(GetLocalizedResource("frmMain_4042_End_"), g_Settings.NCZone, ": ", NullToString(row("zone_end_name"), "")), 1, 35))
                            lvItem.SubItems.Add(Mid(String.Concat(g_Settings.NCDoor, ": ", NullToString(row("door_name"), "")), 1, 35))
                            lvItem.SubItems.Add(Mid(String.Concat(GetLocalizedResource("reader_colon"), NullToString(row("reader_name"), "")), 1, 35))
                        End If

                        ' The row id is stored in the Tag so later code can identify the activity
                        ' row behind the item.
                        lvItem.Tag = row("id")
                        lsv.Items.Add(lvItem)
                    End If
                Next

                Finally
                lsv.EndUpdate()
                lsv.ResumeLayout()
                End Try
            End If

            If lsv.Items.Count > 0 Then
                bReturn = LIST_LOAD.LL_ACTIVITIES_EXIST
            Else
                bReturn = LIST_LOAD.LL_NO_ACTIVITIES_EXIST

            End If


        Catch ex As System.Exception
            ' Err.Number still reflects the caught exception. Number 52 shows the picture-field
            ' message, and any other error shows ex.Message. Either way the function then returns
            ' the initial LL_NO_ACTIVITIES_EXIST.
            If Err.Number = 52 Then
                MsgBox(GetLocalizedResource("frmMain_3243_Database_picture_field_is_corruptImages_can_not_display_For_support_contactRalvaria_at_wwwRalvariacom"))
            Else
                MsgBox(GetLocalizedResource("frmMain_4506_Error_Loading_Activity_Records_") & ex.Message & vbNewLine & GetLocalizedResource("frmMain_3142_For_support_contact_Ralvaria_at_wwwRalvariacom"))
            End If

        Finally
            ' Only a connection created in this call is closed. Setting conn to Nothing affects
            ' only the local ByVal parameter.
            If bCreatedDBConnection AndAlso conn IsNot Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If

                conn.Dispose() : conn = Nothing
            End If

        End Try

        Return bReturn

    End Function
    ''' <summary>
    ''' Hides the filtered-settings box. With bSaveSettings, it persists the time filter, record
    ''' limit and image choice to My.Settings and relabels the view combo. With bUpdateDisplay, it
    ''' reloads filtered activity for the highlighted tree node using the saved limit.
    ''' </summary>
    Private Sub grbFilteredActivityLostFocus(bSaveSettings As Boolean, bUpdateDisplay As Boolean)

        grbFilteredSettings.Visible = False

        If bSaveSettings Then

            ' Exactly one view is shown: the list view when images are wanted, otherwise the grid.
            lsvFilteredAct.Visible = chkShowImagesFilteredAct.Checked
            dgvFilteredAct.Visible = Not chkShowImagesFilteredAct.Checked

            ' Save the settings
            My.Settings._filter_activity_time_constant = cboFilteredTimeFilter.SelectedIndex
            ' Val reads only the leading number, so "25x" stores 25 and non-numeric text stores 0.
            My.Settings._filter_activity_max_records = CInt(Val(txtFilteredMaxRecords.Text))
            My.Settings._display_filtered_activity_images = chkShowImagesFilteredAct.Checked
            My.Settings.Save()

            ' m_bFillingFields is True only while the second combo item's text is rewritten, so
            ' code that checks the flag sees this as a programmatic change.
            m_bFillingFields = True
            cboFilterView.Items.Item(1) = GetLocalizedResource("frmMain_4597_Activity_") & GetNameFromCboFilterIndex(My.Settings._filter_activity_time_constant) & ")"
            m_bFillingFields = False

        End If

        If bUpdateDisplay Then

            'if they've changed settings, show the filtered activity for the currently highlighted node
            Dim tnHighlightedNode As TreeNode = FindHighlightedMainNode()
            ' The second argument is True only when the highlighted node has image index 0 and the
            ' view combo is on its first entry; every other case passes False.
            FillFilteredActivity(tnHighlightedNode, CBool(IIf(tnHighlightedNode.ImageIndex = 0, cboFilterView.SelectedIndex = 0, False)), My.Settings._filter_activity_max_records, Nothing)

        End If


    End Sub
#End Region

#Region "   Tab Control - Recent Activity Tab"

    ''' <summary>
    ''' Hides the recent-activity settings box. When saving, it stores the time filter, record limit
    ''' and image choice, then reloads the recent grid from a cutoff date derived from the saved
    ''' time index and updates its caption.
    ''' </summary>
    Private Sub grbRecentFilterLostFocus(bSaveSettings As Boolean)

        grbRecentSettings.Visible = False

        If bSaveSettings Then

            ' Save the settings
            My.Settings._recent_activity_time_constant = cboRecentFilterTime.SelectedIndex
            My.Settings._recent_activity_max_records = CInt(Val(txtRecentMaxRecords.Text))
            My.Settings._display_recent_activity_images = chkShowImagesRecentAct.Checked
            My.Settings.Save()

            'reload the activity window
            Me.dgvRecentAct.Rows.Clear()
            ' The grid is emptied just before LoadDataGrid so the reload does not append to the
            ' old rows.
            LoadDataGrid(Nothing, dgvRecentAct, ConvertCboFilterIndexToDate(My.Settings._recent_activity_time_constant), "", My.Settings._recent_activity_max_records, chkShowImagesRecentAct.Checked, False, Nothing)
            lblRecentAct.Text = GetLocalizedResource("frmMain_1010_Activity_Occurring_in_Last_") & GetNameFromCboFilterIndex(My.Settings._recent_activity_time_constant)

        End If


    End Sub
#End Region

#Region "   Tab Control - Filter Container and Controls"


    ''' <summary>
    ''' Acts only when there is filter text or the filter label is showing, so calling it with no
    ''' filter active causes no reload. Otherwise it clears the filter and reloads with the same
    ''' arguments TurnFilterOn uses.
    ''' </summary>
    Private Sub TurnFilterOff()

        If txtFilterText.Text <> "" Or lblFilterOn.Visible = True Then
            lblFilterOn.Visible = False
            txtFilterText.Text = ""
            lblFilterOn.Text = GetLocalizedResource("frmMain_4666_Filtered_on")
            Dim tnHighlightedNode As TreeNode = FindHighlightedMainNode()
            FillFilteredActivity(tnHighlightedNode, CBool(IIf(tnHighlightedNode.ImageIndex = 0, cboFilterView.SelectedIndex = 0, False)), My.Settings._filter_activity_max_records, Nothing)
        End If

    End Sub
    Private Sub TurnFilterOn()

        ' Empty text turns the filter off. Text containing an apostrophe or a double quote is
        ' refused with a message and focus is returned to the box, leaving the current filter and
        ' list as they were.
        If txtFilterText.Text = "" Then
            TurnFilterOff()
        ElseIf InStr(txtFilterText.Text, "'") > 0 OrElse InStr(txtFilterText.Text, """") > 0 Then
            MsgBox(GetLocalizedResource("frmMain_4678_Filter_contains_invalid_characters"))
            SetFocusToTextBox(txtFilterText)
        Else
            lblFilterOn.Text = GetLocalizedResource("frmMain_4681_Filtered_on_") & txtFilterText.Text
            lblFilterOn.Visible = True
            Dim tnHighlightedNode As TreeNode = FindHighlightedMainNode()
            FillFilteredActivity(tnHighlightedNode, CBool(IIf(tnHighlightedNode.ImageIndex = 0, cboFilterView.SelectedIndex = 0, False)), My.Settings._filter_activity_max_records, Nothing)
        End If

    End Sub


#End Region


#Region "Tab Control Messages"

    ''' <summary>
    ''' Opens the alarms tab when m_bAlarmsTabOn is set, otherwise the messages tab.
    ''' </summary>
    Private Sub tslblMessages_Click(sender As Object, e As EventArgs)
        If m_bAlarmsTabOn Then
            tcMainTabs.SelectTab(tabAlarms)
        Else
            tcMainTabs.SelectTab(tabMessages)
        End If

    End Sub
    Private Sub dgvMessages_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)

        ' The bold font is created once and cached in fMessagesBold, then reused for every
        ' unacknowledged row instead of being allocated on each formatting event.
        If fMessagesBold Is Nothing Then
            fMessagesBold = New Font(dgvMessages.DefaultCellStyle.Font, FontStyle.Bold)
        End If

        ' Get the content of the cells in the DataGridView.
        If dgvMessages.Rows(e.RowIndex).DataBoundItem("acknowledged") = False Then
            ' Rows that are already acknowledged are not touched here; the selection handler
            ' restores the default font when it acknowledges a row.
            dgvMessages.Rows(e.RowIndex).DefaultCellStyle.Font = fMessagesBold
        End If

    End Sub
    Private Sub dgvMessages_MouseUp(sender As Object, e As MouseEventArgs)

        Dim drSource As DataGridViewRow = Nothing

        ' Only a right click opens the menu. A hit on a header or on empty space gives a row index
        ' below 0, so no menu is shown.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Use the Hit Test method to get each area of the Datagridview that's being clicked on
            Dim HTI As DataGridView.HitTestInfo = dgvMessages.HitTest(e.Location.X, e.Location.Y)

            If HTI.RowIndex >= 0 Then
                drSource = dgvMessages.Rows(HTI.RowIndex)
            End If

            If drSource IsNot Nothing Then

                ' Only the menu entry that changes the row's current state is made visible.
                If Not (drSource.DataBoundItem("acknowledged")) Then
                    MarkAcknowledgedToolStripMenuItem.Visible = True
                    MarkUnacknowledgedToolStripMenuItem.Visible = False
                Else
                    MarkAcknowledgedToolStripMenuItem.Visible = False
                    MarkUnacknowledgedToolStripMenuItem.Visible = True
                End If

                cmsMessages.Show(dgvMessages, e.Location.X, e.Location.Y)
            End If


        End If
    End Sub
    ''' <summary>
    ''' Shows the first selected message in the detail boxes. It then marks every selected
    ''' unacknowledged message as acknowledged in the database, removes its bold font and updates
    ''' the bound value, and finally refreshes the messages alert. Any exception is logged rather
    ''' than shown.
    ''' </summary>
    Private Sub dgvMessages_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' This is executed after clicking on a row in the DataGridView.
        ' It shows the message in the textboxes.

        Dim sSql As String = ""
        Try

            If dgvMessages.SelectedRows.Count = 0 Then Exit Sub

            Dim eMessageType As XPE_CONTROL_MESSAGES = CType(dgvMessages.SelectedRows.Item(0).DataBoundItem("message_type"), Integer)
            txtMsgType.Text = ConvertMessageTypeToString(eMessageType)
            txtMsgContent.Text = dgvMessages.SelectedRows.Item(0).DataBoundItem("content").ToString
            Dim dtTimestamp As Date = dgvMessages.SelectedRows.Item(0).DataBoundItem("timestamp")
            ' The SQLite query already returns local time through datetime(timestamp,
            ' 'localtime'), so only the other databases' values are converted here.
            txtMsgDate.Text = If(g_iConnType = DB_TYPES.SQLite, dtTimestamp, dtTimestamp.ToLocalTime).ToString
            txtMsgDoor.Text = dgvMessages.SelectedRows.Item(0).DataBoundItem("door").ToString
            txtMsgHandheld.Text = dgvMessages.SelectedRows.Item(0).DataBoundItem("reader").ToString
            ' The name column is aliased user_name in the SQLite query and FullName in the others.
            txtMsgName.Text = dgvMessages.SelectedRows.Item(0).DataBoundItem(If(g_iConnType = DB_TYPES.SQLite, "user_name", "FullName")).ToString

            For index = 0 To dgvMessages.SelectedRows.Count - 1
                If Not (dgvMessages.SelectedRows.Item(index).DataBoundItem("acknowledged") = True) Then
                    Dim aMessageID As Integer = CInt(dgvMessages.SelectedRows.Item(index).DataBoundItem("id"))
                    ' Each acknowledged row gets its own UPDATE, keyed by the integer id taken
                    ' from the bound row.
                    sSql = "UPDATE messages SET acknowledged=1, updated_at=NOW() WHERE id=" & aMessageID
                    ExecuteNonQuery(sSql, "", Nothing, Nothing, 0)

                    ' Changing the bold back to normal
                    dgvMessages.SelectedRows.Item(index).DefaultCellStyle.Font = dgvMessages.DefaultCellStyle.Font
                    ' Setting the bound value to True stops CellFormatting from making the row
                    ' bold again on the next repaint.
                    dgvMessages.SelectedRows.Item(index).DataBoundItem("acknowledged") = True
                End If
            Next

            UpdateMessagesAlert()

        Catch ex As Exception
            AddToAppSpecificDatabaseLog(GetExceptionText(ex, 25), LOG_TYPE.Error, LOG_SOURCE.Server)
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the messages grid. It clears the detail boxes, builds a query for the active
    ''' database type with an optional filter from m_dicMessageSearchFilterParameters, and binds the
    ''' resulting table. conn stays Nothing when handed to GetDataTableBySQL.
    ''' </summary>
    Public Sub LoadMessagesTab()

        Dim conn As DbConnection = Nothing
        Dim sSQL As String = ""

        Try

            'Reset the textboxes 
            'On a table reload, if a row is highlighted, then messages textboxes are shared with the alerts tab
            'However if there are no rows of data then we should clear the data in all the textboxes
            txtMsgContent.Text = ""
            txtMsgDate.Text = ""
            txtMsgDoor.Text = ""
            txtMsgHandheld.Text = ""
            txtMsgName.Text = ""

            't-gen1-236 messages panel not filtering correctly
            Dim prefilter As String = ""

            ' The stored clause text is appended straight after " WHERE", so it must form a
            ' complete condition on its own. It is used only when the key exists and its value is
            ' not empty.
            If m_dicMessageSearchFilterParameters IsNot Nothing AndAlso m_dicMessageSearchFilterParameters.ContainsKey("WhereClause") AndAlso m_dicMessageSearchFilterParameters("WhereClause") <> "" Then
                'This variable is a condition with AND 
                'so only if there a valid where clause, we prefix the where condition here. - t-gen1-229
                prefilter &= " WHERE" & m_dicMessageSearchFilterParameters("WhereClause")
            End If


            ' Builds one WHEN branch per XPE_CONTROL_MESSAGES value, mapping the numeric type to
            ' its display string; types not in the enum fall back to the message content. Only the
            ' SQLite and SQL Server queries use this expression.
            Dim sCaseStatement As String = " CASE "
            For Each i As XPE_CONTROL_MESSAGES In [Enum].GetValues(GetType(XPE_CONTROL_MESSAGES))
                sCaseStatement &= "WHEN m.message_type = " & i & " THEN '" & ConvertMessageTypeToString(i) & "'  "
            Next
            sCaseStatement &= " ELSE m.content END as message_type_name, "

            ' Only SQLite, MySQL and SQL Server get a query; for any other g_iConnType, sSQL stays
            ' empty.
            If g_iConnType = DB_TYPES.SQLite Then
                sSQL = "SELECT m.id as id, m.message_type, " & sCaseStatement & " m.content as content, last_name || ', ' || first_name || CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' || mi END AS user_name," &
                    "r.name as reader, d.name as door, datetime(timestamp, 'localtime') as timestamp, m.acknowledged as acknowledged " &
                   "FROM messages m LEFT JOIN readers r ON m.reader_id=r.id LEFT JOIN doors d ON m.door_id=d.id LEFT JOIN users u ON m.user_id=u.id" &
                   prefilter & " ORDER BY timestamp DESC"
            ElseIf g_iConnType = DB_TYPES.MySQL Then
                sSQL = "SELECT *, CONCAT(last_name,', ',first_name, if(mi='' or mi IS NULL,'', CONCAT(' ', mi))) AS FullName, " &
                       "r.name as 'Reader', d.name as 'Door', timestamp, acknowledged FROM ((messages m LEFT JOIN readers r ON m.reader_id=r.id) LEFT JOIN doors d ON m.door_id=d.id) " &
                       "LEFT JOIN users u ON m.user_id=u.id" &
                       prefilter & " ORDER BY timestamp DESC"
            ElseIf g_iConnType = DB_TYPES.SQLServer Then
                sSQL = "SELECT " & sCaseStatement & " *, last_name + ', ' + first_name + CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' + mi END AS FullName," &
                       "r.name as 'Reader', d.name as 'Door', timestamp, acknowledged FROM messages m LEFT JOIN readers r ON m.reader_id=r.id LEFT JOIN doors d ON m.door_id=d.id " &
                       "LEFT JOIN users u ON m.user_id=u.id" &
                       prefilter & " ORDER BY m.timestamp DESC"
            End If

            Dim fontbold As Font = New Font(dgvMessages.DefaultCellStyle.Font, FontStyle.Bold)
            Dim fontitalic As Font = New Font(dgvMessages.DefaultCellStyle.Font, FontStyle.Regular)
            ' Auto-generation is turned off before DataSource is assigned, so only the grid's
            ' predefined columns are shown.
            dgvMessages.AutoGenerateColumns = False 'Added 20190730 because it was loading column twice
            ' Binding a DataTable makes each row's DataBoundItem a DataRowView, which is what the
            ' message handlers index by column name.
            dgvMessages.DataSource = GetDataTableBySQL(sSQL, conn, Nothing, "")

        Catch ex As Exception
            AddToAppSpecificDatabaseLog(GetExceptionText(ex, 25), LOG_TYPE.Error, LOG_SOURCE.Server)
        End Try

    End Sub

#End Region

End Class
