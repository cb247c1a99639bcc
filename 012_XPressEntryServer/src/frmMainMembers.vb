Imports System.Data.Common
Imports Ralvaria.Utilities.Logging

Partial Public Class frmMain

    ''' <summary>
    ''' Shows an error or alert on the status bar's error button; each message is kept in its
    ''' drop-down list, newest first, until acknowledged.
    ''' </summary>
    Private Sub OpenErrorMsg(ByVal sMsg As String, ByVal iType As LOG_TYPE)
        tsbtnShowError.DropDownItems.Insert(0, New ToolStripMenuItem(Now.ToString() & " " & sMsg))
        tsbtnShowError.Text = sMsg
        tsbtnShowError.ForeColor = Color.Red
        tsbtnShowError.Visible = True
    End Sub

    ''' <summary>
    ''' Clears the messages of the error button and hides it.
    ''' </summary>
    Private Sub AcknowledgeErrorMsg()
        tsbtnShowError.DropDownItems.Clear()
        tsbtnShowError.Visible = False
    End Sub

    ''' <summary>
    ''' Fills the filtered activity view for the chosen tree node: the users inside a zone when
    ''' bShowOccupancy, else the node's activity of the chosen time span; as pictures in the list
    ''' when images are shown, else in the grid. The text filter applies when it is set.
    ''' </summary>
    Private Sub FillFilteredActivity(ByVal tnNode As TreeNode, ByVal bShowOccupancy As Boolean, ByVal iMaxRecords As Integer, Optional ByVal conn As DbConnection = Nothing)
        If tnNode Is Nothing Then Return
        Dim bImages As Boolean = chkShowImagesFilteredAct.Checked
        lsvFilteredAct.Visible = bImages
        dgvFilteredAct.Visible = Not bImages
        Dim sFilter As String = If(lblFilterOn.Visible, txtFilterText.Text, "")
        If bShowOccupancy Then
            LoadOccupancyView(bImages, tnNode, tnNode.ImageIndex, sFilter, iMaxRecords, conn)
        ElseIf bImages Then
            LoadFilteredActivityListView(tnNode, lsvFilteredAct, ilsFilteredAct, ConvertCboFilterIndexToDate(My.Settings._filter_activity_time_constant), sFilter, iMaxRecords, conn)
        Else
            LoadDataGrid(tnNode, dgvFilteredAct, ConvertCboFilterIndexToDate(My.Settings._filter_activity_time_constant), sFilter, iMaxRecords, False, False, conn)
        End If
    End Sub

    ''' <summary>
    ''' The Activity History filters carry the names that the settings give doors, zones and users.
    ''' </summary>
    Private Sub SetNCDoorsText()
        chkDoor.Text = g_Settings.NCDoor
    End Sub

    Private Sub SetNCZonesText()
        chkZones.Text = g_Settings.NCPluralZone
    End Sub

    Private Sub SetNCUsersText()
        chkUser.Text = g_Settings.NCUser
    End Sub

    ''' <summary>
    ''' Refreshes the main tab's occupancy: the counts of the zone tree and the total
    ''' (UpdateZoneOccupancies). A forced call, or one 10 s after the last refresh, refreshes at
    ''' once; the calls in between are gathered into one refresh 2 s later. Runs on the UI thread
    ''' whichever thread calls it.
    ''' </summary>
    Private Sub UpdateDisplay(ByVal bForceUpdate As Boolean)
        If InvokeRequired Then
            Me.BeginInvoke(New RunUpdateDisplayAsyncDelegate(AddressOf UpdateDisplay), bForceUpdate)
            Return
        End If
        If bInsideUpdateDisplay Then Return
        bInsideUpdateDisplay = True
        Try
            Dim bNow As Boolean
            SyncLock oZoneOccupancyUpdateTimerLock
                dtZoneOccupancyUpdateRequested = Now
                bNow = bForceUpdate OrElse Now - dtZoneOccupancyActuallyUpdated > m_tsZoneOccupancyForcedUpdate
            End SyncLock
            If bNow Then
                RefreshZoneOccupancies()
            Else
                SyncLock objtmrUpdateZoneOccupancyLock
                    If tmrUpdateZoneOccupancy Is Nothing Then tmrUpdateZoneOccupancy = New Threading.Timer(AddressOf ZoneOccupancyTimerElapsed, Nothing, m_tsZoneOccupancyUpdateTimer, Threading.Timeout.InfiniteTimeSpan)
                End SyncLock
            End If
        Finally
            bInsideUpdateDisplay = False
        End Try
    End Sub

    Private Sub ZoneOccupancyTimerElapsed(ByVal state As Object)
        SyncLock objtmrUpdateZoneOccupancyLock
            tmrUpdateZoneOccupancy.Dispose()
            tmrUpdateZoneOccupancy = Nothing
        End SyncLock
        SyncLock oZoneOccupancyUpdateTimerLock
            If dtZoneOccupancyUpdateRequested <= dtZoneOccupancyActuallyUpdated Then Return
        End SyncLock
        If IsHandleCreated AndAlso Not IsDisposed Then Me.BeginInvoke(New RefreshZoneOccupanciesDelegate(AddressOf RefreshZoneOccupancies))
    End Sub

    Private Sub RefreshZoneOccupancies()
        SyncLock oZoneOccupancyUpdateTimerLock
            dtZoneOccupancyActuallyUpdated = Now
        End SyncLock
        UpdateZoneOccupancies()
    End Sub

End Class
