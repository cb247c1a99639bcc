' Shows rows from the server_logs table in a paged grid on the server activity tab, filtered by
' search text, optional start and end dates, and Type/Source header-cell filters. RefreshServerLog
' is the main path: it builds a WHERE clause from those controls, counts matches to size the
' pages, fetches one page newest first, converts UTC timestamps to local time and binds the
' result. When the context count is above zero, each hit is widened to its neighbouring ids.
' ServerLogActivity pushes live entries straight into the bound table, applying the same kinds of
' filter in memory. The navigator handlers only move m_iPageLocation and call RefreshServerLog
' again, which clamps it to a valid page.
Imports XPressEntry.xpressAPIService

Imports System.ComponentModel
Imports Ralvaria.Utilities.Logging
Imports System.Data.SQLite
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Forms
Imports XPressEntry
Imports System.Data

Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase

    Friend WithEvents tabServerActivity As TabPage
    Friend WithEvents dtpLogDateStart As DateTimePicker
    Friend WithEvents chkLogStartDate As CheckBox
    Friend WithEvents lblNoResults As Label
    Friend WithEvents dgvServerLog As DataGridView
    Friend WithEvents txtSearch As TextBox
    Friend WithEvents bnRecords As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents dtpLogDateEnd As DateTimePicker
    Friend WithEvents chkLogEndDate As CheckBox
    ''' <summary>
    ''' Its value is the number of neighbouring ids shown on each side of every hit; zero turns
    ''' context mode off.
    ''' </summary>
    Friend WithEvents nudLogContext As NumericUpDown
    Friend WithEvents rtbServerLogData As RichTextBox
    ''' <summary>
    ''' UpdateActivitySearchWithContext points this at the newest DataSet, and ServerLogActivity
    ''' reads the table back through the grid's DataSource, so both depend on the grid being bound
    ''' through it.
    ''' </summary>
    Friend WithEvents ServerLogsBindingSource As BindingSource
    Friend WithEvents filterStatusLabel As Label
    Friend WithEvents colServerLogTimestamp As DataGridViewTextBoxColumn
    Friend WithEvents colServerLogType As DataGridViewTextBoxColumn
    Friend WithEvents colServerLogSource As DataGridViewTextBoxColumn

    Private dd As Boolean

#Region "Active Server Log"

    Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs)
        ' The search runs on Enter rather than on every keystroke.
        If e.KeyValue = Keys.Enter Then
            RefreshServerLog()
            ' Clearing the selection matters to ServerLogActivity, which scrolls live entries to
            ' the top only when no row is selected.
            dgvServerLog.ClearSelection()
        End If
    End Sub


    ''' <summary>
    ''' An unchecked date takes no part in the WHERE clause, so moving its picker only refreshes
    ''' when the box is ticked; refreshes are also suppressed while the form loads.
    ''' </summary>
    Private Sub dtpLogDateStart_ValueChanged(sender As Object, e As EventArgs)
        If Not m_bLoadingForm AndAlso chkLogStartDate.Checked Then
            RefreshServerLog()
        End If
    End Sub

    Private Sub dtpLogDateEnd_ValueChanged(sender As Object, e As EventArgs)
        If Not m_bLoadingForm AndAlso chkLogEndDate.Checked Then
            RefreshServerLog()
        End If
    End Sub


    Friend Sub ServerLogActivity(lstLM As List(Of Ralvaria.Utilities.Logging.LogEntry))

        ' Calls from other threads are queued onto the UI thread with BeginInvoke and return at
        ' once, so the logging side never waits for the grid.
        If Me.InvokeRequired AndAlso Me.IsHandleCreated Then
            Me.BeginInvoke(New ServerLogActivityDelegate(AddressOf ServerLogActivity), New Object() {lstLM})
            Return
        End If

        Try
            ' Entries arriving while another tab is shown are not kept here; they are read back
            ' from the table by the next RefreshServerLog.
            If tcMainTabs.SelectedTab IsNot tabServerActivity Then
                Exit Sub
            End If

            ' The grid must be bound to a BindingSource over a DataSet, as
            ' UpdateActivitySearchWithContext sets up; when it is not, the cast fails and the
            ' Catch below logs the error.
            Dim bind As BindingSource = DirectCast(dgvServerLog.DataSource, BindingSource)
            Dim dt As DataTable
            dt = DirectCast(bind.DataSource, DataSet).Tables(0)

            If dt Is Nothing Then
                Exit Sub
            End If

            ' Above 5000 rows live entries are not merged into the table at all.
            If dt.Rows.Count > 5000 Then
                'too many rows in the Datatable to handle efficiently...
                Exit Sub
            End If

            Dim iAddedRows As Integer = 0
            ' Scroll position and selection state are captured before any insert so they can be
            ' restored afterwards.
            Dim iCurFirstDisplayedScrollingRowIndex As Integer = dgvServerLog.FirstDisplayedScrollingRowIndex
            Dim bHasSelectedRows As Boolean = dgvServerLog.SelectedRows.Count > 0

            dgvServerLog.SuspendLayout()
            For Each logMessage In lstLM

                If chkLogStartDate.Checked Then
                    If logMessage.created_at.ToLocalTime() < dtpLogDateStart.Value Then
                        Continue For
                    End If
                End If
                If chkLogEndDate.Checked Then
                    If logMessage.created_at.ToLocalTime() > dtpLogDateEnd.Value Then
                        Continue For
                    End If
                End If
                ' The search is active only when the trimmed text is non-empty, and the match is
                ' case-insensitive containment, unlike the SQL LIKE used for a full refresh.
                If txtSearch.Text.Trim() <> "" Then
                    If Not logMessage.sMsg.ToLower.Contains(txtSearch.Text.ToLower()) Then
                        Continue For
                    End If
                End If

                ' Column names match the aliases from BuildServerLogActivityFields, and
                ' Source/Type hold display names rather than codes so the header filters below can
                ' compare them as text.
                Dim row As DataRow = dt.NewRow
                row("id") = logMessage.iID
                row("timestamp") = logMessage.created_at.ToLocalTime.ToString("yyyy-MM-dd HH:mm:ss")
                row("Source") = Ralvaria.Utilities.Logging.LogEntry.GetLogSourceName(logMessage.iSource)
                row("Type") = Ralvaria.Utilities.Logging.LogEntry.GetLogTypeName(logMessage.iType)
                row("Data") = logMessage.sMsg

                'now check the current filter to see if we should add this or not.
                Dim typeFilter As cFilterColumnHeaderCell = DirectCast(colServerLogType.HeaderCell, cFilterColumnHeaderCell)
                ' An empty filter value or "(All)" means the column is not filtered.
                If Not String.IsNullOrEmpty(typeFilter.GetSelectedFilterValue) AndAlso Not typeFilter.GetSelectedFilterValue = "(All)" Then
                    If row("Type") <> typeFilter.GetSelectedFilterValue Then
                        Continue For
                    End If
                End If

                Dim sourceFilter As cFilterColumnHeaderCell = DirectCast(colServerLogSource.HeaderCell, cFilterColumnHeaderCell)
                If Not String.IsNullOrEmpty(sourceFilter.GetSelectedFilterValue) AndAlso Not sourceFilter.GetSelectedFilterValue = "(All)" Then
                    If row("Source") <> sourceFilter.GetSelectedFilterValue Then
                        Continue For
                    End If
                End If

                iAddedRows += 1
                ' Inserting at index 0 keeps the newest first, matching the created_at DESC order
                ' of a refresh; for a list [A, B], B ends on top above A.
                dt.Rows.InsertAt(row, 0)
            Next
            dgvServerLog.ResumeLayout()
            dgvServerLog.DataSource = bind

            'Keep previously selected position or scroll to top
            If Not bHasSelectedRows Then
                dgvServerLog.ClearSelection()
                dgvServerLog.FirstDisplayedScrollingRowIndex = 0
            Else
                ' The first visible row moves down by the number of inserted rows so the same rows
                ' stay on screen; first visible row 10 with 3 rows added becomes 13.
                dgvServerLog.FirstDisplayedScrollingRowIndex = iCurFirstDisplayedScrollingRowIndex + iAddedRows
            End If

        Catch ex As Exception
            ' Failures are logged rather than thrown, so a bad entry never escapes into the caller
            ' that posted the batch.
            AddToAppSpecificDatabaseLog("Error Building Server Log Message: " & ex.Message, LOG_TYPE.INF, LOG_SOURCE.IDCAREX)
        End Try

    End Sub

    Private Sub lblNewActivity_Click(sender As Object, e As EventArgs)
        RefreshServerLog()
    End Sub

    ''' <summary>
    ''' Returns either an empty string or text beginning " WHERE ", so callers append it directly
    ''' after the table name. Single quotes in the search text are doubled before it is embedded in
    ''' the LIKE pattern.
    ''' </summary>
    Private Function BuildServerLogActivitySQLWhere() As String
        Dim sWhere As String = ""


        If txtSearch.Text <> "" Then
            sWhere = sWhere & " (data LIKE '%" & txtSearch.Text.Replace("'", "''") & "%') "
        End If

        If chkLogStartDate.Checked Then
            If sWhere <> "" Then
                sWhere &= " AND "
            End If
            ' created_at is stored in UTC, so the picked local time is taken to UTC first. This
            ' format compares as text in chronological order, so a plain string comparison
            ' against created_at works. FFFFFFF drops trailing zero fractions.
            sWhere = sWhere & " (created_at >= '" & dtpLogDateStart.Value.ToUniversalTime().ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF") & "')"
        End If

        If chkLogEndDate.Checked Then
            If sWhere <> "" Then
                sWhere &= " AND "
            End If
            sWhere = sWhere & " (created_at <= '" & dtpLogDateEnd.Value.ToUniversalTime().ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF") & "')"
        End If

        'now do primary filter list for severity / Category
        Dim sFilter As String = GetCurrentServerLogFilter()

        If Not String.IsNullOrEmpty(sFilter) Then

            ' The header filters hold text such as [Source]='name', but the table stores numeric
            ' codes; each display name is rewritten to its enum's numeric value (VB's & turns an
            ' enum into its number), e.g. [Type]='name of INF' becomes [Type]= followed by INF's
            ' code. Filter text in any other form passes through unchanged.
            For Each logSource As LOG_SOURCE In [Enum].GetValues(GetType(LOG_SOURCE))
                sFilter = sFilter.Replace("[Source]='" & Ralvaria.Utilities.Logging.LogEntry.GetLogSourceName(logSource) & "'", "[Source]=" & logSource)
            Next

            For Each logType As LOG_TYPE In [Enum].GetValues(GetType(LOG_TYPE))
                sFilter = sFilter.Replace("[Type]='" & Ralvaria.Utilities.Logging.LogEntry.GetLogTypeName(logType) & "'", "[Type]=" & logType)
            Next

            If sWhere <> "" Then
                sWhere &= " And "
            End If

            sWhere &= sFilter

        End If

        'add where to the SQL if needed
        If sWhere <> "" Then
            sWhere = " WHERE " & sWhere
        End If

        Return sWhere
    End Function

    ''' <summary>
    ''' Builds the SELECT list that turns stored numeric type and source codes into display names
    ''' with CASE expressions, one WHEN per enum member, so unmapped codes show as 'Other' or
    ''' 'Unknown'. The aliases timestamp, Type, Source and Data are the column names the grid, the
    ''' header filters and ServerLogActivity rely on.
    ''' </summary>
    Private Function BuildServerLogActivityFields() As String

        Dim sSourceFilter As String = ""
        For Each logSource As LOG_SOURCE In [Enum].GetValues(GetType(LOG_SOURCE))
            sSourceFilter &= " WHEN " & logSource & " THEN '" & Ralvaria.Utilities.Logging.LogEntry.GetLogSourceName(logSource) & "' "
        Next

        Dim sTypeFilter As String = ""
        For Each logType As LOG_TYPE In [Enum].GetValues(GetType(LOG_TYPE))
            sTypeFilter &= " WHEN " & logType & " THEN '" & Ralvaria.Utilities.Logging.LogEntry.GetLogTypeName(logType) & "' "
        Next

        Dim sFields As String = "id, "
        sFields &= "created_at AS timestamp, "
        sFields &= "CASE type " & sTypeFilter & " ELSE 'Other' END AS [Type], CASE source " & sSourceFilter & " ELSE 'Unknown' END as [Source], data AS [Data] "
        Return sFields

    End Function

    ''' <summary>
    ''' Skips all work while the form loads, when it is hidden or has no handle, or when another tab
    ''' is selected, so callers can invoke it freely on any change.
    ''' </summary>
    Public Sub RefreshServerLog()
        'filters, fields... 

        If m_bLoadingForm OrElse Not Me.Visible OrElse Not Me.IsHandleCreated Then
            Exit Sub
        End If

        If tcMainTabs.SelectedTab IsNot tabServerActivity Then
            Exit Sub
        End If

        rtbServerLogData.Clear()


        m_bFillingLog = True

        dgvServerLog.Update()

        colServerLogTimestamp.DefaultCellStyle.Format = g_Settings.TimestampDisplayFormat

        Dim dgvLogHeight = dgvServerLog.Height - Me.dgvServerLog.ColumnHeadersHeight
        Dim rowHeight = dgvServerLog.RowTemplate.Height
        If rowHeight = 0 Then
            rowHeight = 22
        End If

        'if the rowHeight or height differs from the defaults on another...  not sure how to handle this.. options
        'IMHO, the datagridview should have a timer perhaps... that checks every second, and once the forms settles (1 sec without resize)
        'resize the grid according to the number of rows that can be displayed within the new height, rather than resizing it on every move..
        m_iPageSize = (dgvLogHeight \ rowHeight) * 2

        Dim sWhere As String = BuildServerLogActivitySQLWhere()

        Dim iTotalRows As Integer = ExecuteScalarQuery("SELECT COUNT(id) FROM server_logs " + sWhere, "", Nothing, Nothing, "")

        ' A grid shorter than one row gives a page size of zero, so 50 is used instead, keeping
        ' the divisions by m_iPageSize valid.
        If m_iPageSize = 0 Then
            m_iPageSize = 50
        End If
        m_iLastPage = iTotalRows \ m_iPageSize

        ' In context mode the page query selects only id, because UpdateActivitySearchWithContext
        ' re-reads full rows around each id; this is also why the local-time conversion below is
        ' skipped then.
        Dim bContextMode As Boolean = nudLogContext.Value > 0
        Dim sFields As String = BuildServerLogActivityFields()

        Dim iLimit As Integer = 0
        Dim iOffset As Integer = 0

        ' Clamps m_iPageLocation and computes the final m_iLastPage; only the ByRef limit and
        ' offset are used here.
        BuildCurrentServerLogPagination(iTotalRows, iLimit, iOffset)

        UpdateBindingNavigatorsWithLocalVariables()

        Dim dsTickets As DataSet = GetPaginatedDataSet("server_logs", IIf(bContextMode, "id", sFields), sWhere, "created_at DESC", iLimit, iOffset, Nothing, Nothing)

        If dsTickets Is Nothing OrElse dsTickets.Tables(0).Rows.Count = 0 Then
            lblNoResults.Visible = True
            dgvServerLog.DataSource = Nothing
        Else

            If Not bContextMode Then
                'This seems like the only way to convert the dates into the current timezone for display,
                'Breaks templated data types and is slow, but optimizing the number of columns should help.
                For Each logRow As DataRow In dsTickets.Tables(0).Rows
                    logRow("Timestamp") = CDate(logRow("Timestamp")).ToLocalTime
                Next
            End If

            dgvServerLog.SuspendPaint

            ' The no-results label also appears when the context query finds nothing.
            lblNoResults.Visible = Not UpdateActivitySearchWithContext(nudLogContext.Value, dgvServerLog, dsTickets)
            If dgvServerLog.Columns.Contains("id") Then
                dgvServerLog.Columns("id").Visible = False
            End If
            If dgvServerLog.Columns.Contains("rowNo") Then
                dgvServerLog.Columns("rowNo").Visible = False
            End If

            dgvServerLog.ResumePaint

        End If

        m_bFillingLog = False

    End Sub

    ''' <summary>
    ''' Binds the grid and returns True, or returns False without rebinding when the context query
    ''' comes back empty. With a zero or negative count the fetched page is bound as it is.
    ''' </summary>
    Private Function UpdateActivitySearchWithContext(iContextCount As Integer, ByRef dgv As DataGridView, dsAct As DataSet) As Boolean

        If iContextCount <= 0 Then
            Dim dsEmpty As New DataSet
            Me.ServerLogsBindingSource.DataSource = dsAct
            Me.ServerLogsBindingSource.DataMember = "Table"
            dgv.DataSource = ServerLogsBindingSource
            Return True
        End If

        Dim sContextSQLWhere As String = ""
        Dim lstPrimidIDs As New List(Of Long)


        ' Each hit contributes an id range of the context count on either side; hits 100 and 103
        ' with count 2 give (id >= 98 AND id <= 102) OR (id >= 101 AND id <= 105). Overlapping
        ' ranges still return each row once, and these ranges apply none of the search, date or
        ' header filters.
        For Each dr As DataRow In dsAct.Tables(0).Rows

            If sContextSQLWhere <> "" Then
                sContextSQLWhere &= " OR "
            End If
            lstPrimidIDs.Add(dr("id"))
            sContextSQLWhere &= "("
            sContextSQLWhere &= "id >= " & dr("id") - iContextCount
            sContextSQLWhere &= " AND id <= " & dr("id") + iContextCount
            sContextSQLWhere &= ")"
        Next

        Dim sLogFields As String = BuildServerLogActivityFields()

        Dim dsNewCTX As DataSet = GetDataSetBySQL("SELECT " & sLogFields & " FROM server_logs WHERE " & sContextSQLWhere & " ORDER BY created_at DESC ", Nothing, Nothing, "")


        If dsNewCTX Is Nothing OrElse dsNewCTX.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        'This seems like the only way to convert the dates into the current timezone for display,
        'Breaks templated data types and is slow, but optimizing the number of columns should help.
        For Each logRow As DataRow In dsNewCTX.Tables(0).Rows
            Dim logTimestamp As Date = CDate(logRow("Timestamp"))
            logRow("Timestamp") = logTimestamp.ToLocalTime
        Next

        Me.ServerLogsBindingSource.DataSource = dsNewCTX
        Me.ServerLogsBindingSource.DataMember = "Table"
        dgv.DataSource = ServerLogsBindingSource

        'now loop and highlight or modify the "selected" rows to indicate that they 
        'are part of the search but not context rows.
        For Each dgr As DataGridViewRow In dgv.Rows
            Dim iVal As Long = dgr.DataBoundItem("id")
            If lstPrimidIDs.Contains(iVal) Then
                'Primary Row
                For Each dgc As DataGridViewCell In dgr.Cells
                    dgc.Style.BackColor = Color.LightGreen
                Next
                Continue For
            End If
            For Each dgc As DataGridViewCell In dgr.Cells
                dgc.Style.BackColor = Color.LightGoldenrodYellow
            Next
        Next

        Return True

    End Function


    ''' <summary>
    ''' The last page is the rounded-up quotient; with 95 rows and a page size of 40 it is 3. Pages
    ''' at or below 1 become page 1 with offset 0, and a page whose offset reaches past the total
    ''' moves to the last page, so asking for page 5 gives page 3 at offset 80.
    ''' </summary>
    Private Function BuildCurrentServerLogPagination(iTotal As Integer, ByRef iLimit As Integer, ByRef iOffset As Integer) As String

        Dim sPagination As String = ""

        m_iLastPage = (iTotal + m_iPageSize - 1) \ m_iPageSize


        If m_iPageLocation <= 1 Then
            m_iPageLocation = 1
            sPagination &= " LIMIT " & m_iPageSize
            iOffset = 0
        Else
            If ((m_iPageLocation - 1) * m_iPageSize) < iTotal Then
                sPagination &= " LIMIT " & m_iPageSize & " OFFSET " & ((m_iPageLocation - 1) * m_iPageSize)
                iOffset = ((m_iPageLocation - 1) * m_iPageSize)
            Else
                ' Max keeps the page at 1 when there are no rows and the last page is 0.
                m_iPageLocation = Math.Max(m_iLastPage, 1)
                sPagination &= " LIMIT " & m_iPageSize & " OFFSET " & ((m_iPageLocation - 1) * m_iPageSize)
                iOffset = ((m_iPageLocation - 1) * m_iPageSize)
            End If
        End If

        iLimit = m_iPageSize

        Return sPagination

    End Function

    Private Sub UpdateBindingNavigatorsWithLocalVariables()
        'and update UX
        Me.BindingNavigatorPositionItem.Text = m_iPageLocation.ToString()
        Me.BindingNavigatorCountItem.Text = "of " & m_iLastPage.ToString()

        Me.BindingNavigatorPositionItem.Enabled = True

        ' One page or none: all move buttons are turned off and the count shows "of 1" instead
        ' of "of 0".
        If m_iLastPage <= 1 Then

            Me.BindingNavigatorMoveFirstItem.Enabled = False
            Me.BindingNavigatorMovePreviousItem.Enabled = False
            Me.BindingNavigatorMoveLastItem.Enabled = False
            Me.BindingNavigatorMoveNextItem.Enabled = False

            ' With at most one page the grid is stretched down to the navigator's bottom edge.
            dgvServerLog.Height = bnRecords.Bottom

            If m_iPageLocation = 1 AndAlso m_iLastPage = 0 Then
                m_iLastPage = 1
                Me.BindingNavigatorCountItem.Text = "of " & m_iLastPage.ToString()
            End If

        ElseIf m_iPageLocation = 0 Then

            Me.BindingNavigatorMoveFirstItem.Enabled = False
            Me.BindingNavigatorMovePreviousItem.Enabled = False
            Me.BindingNavigatorMoveLastItem.Enabled = True
            Me.BindingNavigatorMoveNextItem.Enabled = True

        ElseIf m_iPageLocation = m_iLastPage Then

            Me.BindingNavigatorMoveFirstItem.Enabled = True
            Me.BindingNavigatorMovePreviousItem.Enabled = True
            Me.BindingNavigatorMoveLastItem.Enabled = False
            Me.BindingNavigatorMoveNextItem.Enabled = False

        Else
            Me.BindingNavigatorMoveFirstItem.Enabled = True
            Me.BindingNavigatorMovePreviousItem.Enabled = True
            Me.BindingNavigatorMoveLastItem.Enabled = True
            Me.BindingNavigatorMoveNextItem.Enabled = True
        End If
        Me.bnRecords.Enabled = True

    End Sub


    Private Sub BindingNavigatorMovePreviousItem_Click(sender As Object, e As EventArgs)
        ' Stepping below page 1 or past the last page is corrected by
        ' BuildCurrentServerLogPagination during the refresh.
        m_iPageLocation -= 1
        RefreshServerLog()
    End Sub

    Private Sub BindingNavigatorMoveFirstItem_Click(sender As Object, e As EventArgs)
        m_iPageLocation = 1
        RefreshServerLog()
    End Sub

    Private Sub BindingNavigatorMoveNextItem_Click(sender As Object, e As EventArgs)
        m_iPageLocation += 1
        RefreshServerLog()
    End Sub

    Private Sub BindingNavigatorMoveLastItem_Click(sender As Object, e As EventArgs)
        m_iPageLocation = m_iLastPage
        RefreshServerLog()
    End Sub

    ''' <summary>
    ''' Any text that parses as an integer jumps to that page at once; out-of-range numbers are
    ''' clamped by the pagination step.
    ''' </summary>
    Private Sub BindingNavigatorPositionItem_TextChanged(sender As Object, e As EventArgs)

        Dim i = -1

        If Integer.TryParse(BindingNavigatorPositionItem.Text, i) Then
            m_iPageLocation = i
            RefreshServerLog()
        End If

    End Sub

    ''' <summary>
    ''' Only digits, control keys such as Backspace, and '.' get through; text containing '.' fails
    ''' Integer.TryParse, so it does not trigger a refresh.
    ''' </summary>
    Private Sub BindingNavigatorPositionItem_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Not Char.IsControl(e.KeyChar) AndAlso
           Not Char.IsDigit(e.KeyChar) AndAlso
           e.KeyChar <> "."c Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Swaps the plain header cells of the Type and Source columns for filter header cells whose
    ''' changes call HeaderCellFiltered. Type options keep a fixed severity order and Source options
    ''' are sorted alphabetically; other columns keep their headers.
    ''' </summary>
    Private Sub dgvServerLog_BindingContextChanged(sender As Object, e As EventArgs)

        filterStatusLabel.Visible = False

        For Each dgc As DataGridViewColumn In dgvServerLog.Columns
            Dim lstOptions As New ArrayList

            If dgc Is colServerLogType Then
                lstOptions.Add(LogEntry.GetLogTypeName(LOG_TYPE.DEBUG))
                lstOptions.Add(LogEntry.GetLogTypeName(LOG_TYPE.INF))
                lstOptions.Add(LogEntry.GetLogTypeName(LOG_TYPE.WARN))
                lstOptions.Add(LogEntry.GetLogTypeName(LOG_TYPE.ERR))
                lstOptions.Add(LogEntry.GetLogTypeName(LOG_TYPE.CRIT))
                lstOptions.Add(LogEntry.GetLogTypeName(LOG_TYPE.MSG))
            ElseIf dgc Is colServerLogSource Then

                For Each logSource As LOG_SOURCE In [Enum].GetValues(GetType(LOG_SOURCE))
                    lstOptions.Add(LogEntry.GetLogSourceName(logSource))
                Next
                lstOptions.Sort()
            End If

            If lstOptions.Count > 0 Then
                Dim newheadercell = New cFilterColumnHeaderCell(dgc.HeaderCell, lstOptions)
                AddHandler newheadercell.FilterUpdated, AddressOf HeaderCellFiltered
                newheadercell.FilteringEnabled = True
                dgc.HeaderCell = newheadercell
            End If

        Next

        Me.dgvServerLog.AutoResizeColumns()

    End Sub

    ''' <summary>
    ''' Resets the selection of every filter header cell and hides the status label.
    ''' </summary>
    Private Sub RemoveHeaderCellFilters()
        For Each dgcColumn As DataGridViewColumn In dgvServerLog.Columns()
            If TypeOf dgcColumn.HeaderCell Is cFilterColumnHeaderCell Then
                DirectCast(dgcColumn.HeaderCell, cFilterColumnHeaderCell).ResetFilter()
            End If
        Next

        filterStatusLabel.Visible = False

    End Sub

    ''' <summary>
    ''' Joins the filter text of every filtered header with " AND " and then trims the trailing
    ''' separator, so "A" and "B" yield "A AND B", and no filters yield an empty string.
    ''' </summary>
    Private Function GetCurrentServerLogFilter() As String
        Dim sFilter As String = ""

        For Each dgcColumn As DataGridViewColumn In dgvServerLog.Columns()
            If TypeOf dgcColumn.HeaderCell Is cFilterColumnHeaderCell Then
                Dim HeaderCell As cFilterColumnHeaderCell = DirectCast(dgcColumn.HeaderCell, cFilterColumnHeaderCell)
                If Not String.IsNullOrEmpty(HeaderCell.GetFilter) Then
                    sFilter = sFilter & HeaderCell.GetFilter() & " AND "
                End If
            End If
        Next

        If sFilter.EndsWith(" AND ") Then
            sFilter = sFilter.Substring(0, sFilter.Length - 5)
        End If

        Return sFilter

    End Function

    ''' <summary>
    ''' Shows the combined filter text in the status label, or hides it when nothing is filtered,
    ''' and then reloads the grid so the server-side WHERE clause picks up the change.
    ''' </summary>
    Private Sub HeaderCellFiltered(sender As Object)
        Dim sFilter As String = GetCurrentServerLogFilter()

        If String.IsNullOrEmpty(sFilter) Then
            filterStatusLabel.Visible = False
        Else
            filterStatusLabel.Visible = True
            filterStatusLabel.Text = sFilter
        End If

        RefreshServerLog()

    End Sub

    Private Sub dgvServerLog_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs)

    End Sub

    Private Sub ServerLogsBindingSource_ListChanged(sender As Object, e As ListChangedEventArgs)

    End Sub
#End Region

End Class
