' Main window of the entry server. It receives notifications from background components about
' alarms, activity batches, zone changes, reader changes, service state and sync status. Each
' public handler first re-posts itself onto the UI thread with BeginInvoke, then updates the grid,
' tree views, status strip labels or the shared alarm and muster forms. SyncStatusChanged writes
' the four sync-running flags, and ShowImportStatus reads them to colour the sync labels. The
' constructor hooks process-wide exception handlers that append to a desktop log. FormClosing
' confirms the exit, closes child forms, stops report servers, records the shutdown in
' server_activities and saves the window layout.
Imports Ralvaria.Models
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Forms
Imports Ralvaria.Utilities
Imports Ralvaria.Controls
Imports Ralvaria.ScheduleTimer
Imports System.Data.Common
Imports System.Threading
Imports WeifenLuo.WinFormsUI.Docking
Imports System.IO

Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase

#Region "Controls"
    Friend WithEvents tcMainTabs As System.Windows.Forms.TabControl
    Friend WithEvents tabMain As System.Windows.Forms.TabPage
    Friend WithEvents dgvRecentAct As System.Windows.Forms.DataGridView
    Friend WithEvents tabActivityHistory As System.Windows.Forms.TabPage
    Friend WithEvents SplConMain As System.Windows.Forms.SplitContainer
    Friend WithEvents SplConMainFilterAndActivity As System.Windows.Forms.SplitContainer
    Friend WithEvents lblAHNewRecords As System.Windows.Forms.Label
    Friend WithEvents tsSeparator1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsServiceStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblActivitySync As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblPartial As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblFull As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblOccupancySync As System.Windows.Forms.ToolStripStatusLabel
#End Region

#Region "Member Variables"
    ''' <summary>
    ''' When True, FormClosing skips the exit confirmation, so code that closes the form itself can
    ''' set this first to avoid the Yes/No prompt.
    ''' </summary>
    Public m_bOverrideExitMsgBox As Boolean = False
    ''' <summary>
    ''' Starts True and is set True again in the constructor before InitializeComponent runs.
    ''' </summary>
    Public m_bLoadingForm As Boolean = True
    Private m_bImageChanged As Boolean = False
    Private m_bDBContainsAdminUser As Boolean = False
    Private m_bDBAddingFirstAdmin As Boolean = False
    Private m_bDeletedRecord As Boolean = False
    Private sOldNodeIndex As String = "-1"
    Private m_bReloadingTreeView As Boolean = False
    Private m_bHideExitUser As Boolean = False
    Private m_sEmpIDToViewHistoryOf As String

    Private m_dicMessageSearchFilterParameters As Dictionary(Of String, String) = Nothing

    Private m_bAlarmsTabOn As Boolean = False
#End Region

#Region "Fingerprint"
    Private lstUserFingerprints As New List(Of FingerprintData)
    Private m_iSelectedFingerprint As Integer = -1
#End Region

#Region "Misc Member variables"
    Private iLastIndex As Integer = -1

    Private WithEvents SaveFileDialog1 As New SaveFileDialog
    Private WithEvents OpenFileDialog1 As New OpenFileDialog
    Private WithEvents OpenFileDialog2 As New OpenFileDialog
#End Region

#Region "Data Manager"
    Private m_bFullSyncRunning As Boolean = False
    Private m_bActivitySyncRunning As Boolean = False
    Private m_bOccupancySyncRunning As Boolean = False
    Private m_bPartialSyncRunning As Boolean = False
#End Region

#Region "TreeView"
    Private m_iClickedTrvZoneID As Integer = -1
    Private m_iSelectedUserID As Integer = -1

    Private sLastNodeName As String = ""
    Private sLastTabName As String = ""

    Private bInsideUpdateDisplay As Boolean = False
    Private rootRecurseTN As TreeNode = Nothing

    Private m_htScrollingIndexes As Hashtable = New Hashtable
#End Region

#Region "Recent Activity"
    ''' <summary>
    ''' Maps an integer id to the last time it was seen. The concurrent dictionary type allows reads
    ''' and writes from threads other than the UI thread without an extra lock.
    ''' </summary>
    Private m_LastSeenDictionary As Concurrent.ConcurrentDictionary(Of Integer, DateTime) = New Concurrent.ConcurrentDictionary(Of Integer, DateTime)
#End Region

#Region "Messages"
    Private fMessagesBold As Font = Nothing
#End Region

    Private m_bFillingLog As Boolean = False
    Private m_iLastPage As Integer = -1
    Private m_iPageLocation As Integer = -1
    Private m_iPageSize As Integer = 10

#Region "Zone Occupancy"
    Private oZoneOccupancyUpdateTimerLock As New Object
    Private tmrUpdateZoneOccupancy As Threading.Timer = Nothing
    Private objtmrUpdateZoneOccupancyLock As Object = New Object
    ''' <summary>
    ''' Both zone occupancy timestamps start far in the past at 1970, so the first elapsed-time
    ''' comparison against the current time counts as long overdue.
    ''' </summary>
    Private dtZoneOccupancyActuallyUpdated As Date = #1/1/1970#
    Private dtZoneOccupancyUpdateRequested As Date = #1/1/1970#
    ''' <summary>
    ''' Ten seconds for a forced occupancy refresh and two seconds for the update timer interval.
    ''' </summary>
    Private m_tsZoneOccupancyForcedUpdate As TimeSpan = New TimeSpan(0, 0, 10)
    Private m_tsZoneOccupancyUpdateTimer As TimeSpan = New TimeSpan(0, 0, 2)
#End Region

#Region "Alarm Handling"
    Public Delegate Sub AlarmCreatedHandlerDelegate(ByVal objAlarm As AlarmActivityData)
    ''' <summary>
    ''' Called from background threads. When InvokeRequired, it queues a call to itself with the
    ''' same alarm on the UI thread and returns at once, so the caller is not blocked and the code
    ''' below only ever runs on the UI thread.
    ''' </summary>
    Public Sub AlarmCreatedHandler(ByVal alarmData As Ralvaria.Models.AlarmActivityData)
        If InvokeRequired Then
            Me.BeginInvoke(New AlarmCreatedHandlerDelegate(AddressOf AlarmCreatedHandler), alarmData)
            Return
        End If

        ' The alarm form may not be open, in which case only the critical message and the alarm
        ' count are updated.
        If g_frmAlarms IsNot Nothing Then
            g_frmAlarms.AddAlarmsToList(alarmData)
        End If

        OpenErrorMsg("PANIC ALERT " & alarmData.description, Logging.LOG_TYPE.CRITICAL)
        UpdateAlarmsCount()
    End Sub
#End Region

#Region "Activity Handling"
    Public Delegate Sub ActivityCreatedHandlerDelegate(ByVal objInfo As List(Of ActivityData))
    ''' <summary>
    ''' Handles one batch of new activity. Reader records decide whether reader nodes or the alarm
    ''' tree must be refreshed, and recent badge records are inserted into the recent activity grid.
    ''' The refreshes run once after the whole batch, however many records triggered them.
    ''' </summary>
    Public Sub ActivityCreatedHandler(ByVal lstInfo As List(Of ActivityData))
        If InvokeRequired Then
            Me.BeginInvoke(New ActivityCreatedHandlerDelegate(AddressOf ActivityCreatedHandler), lstInfo)
            Return
        End If

        Dim stwMyTest As New Stopwatch
        stwMyTest.Start()

        If lstInfo IsNot Nothing Then
            Dim bUpdateRecents As Boolean = False
            Dim bUpdateReaders As Boolean = False
            Dim bUpdateMessages As Boolean = False

            Dim bUpdateAlarms As Boolean = False

            ' The muster form receives the complete, unfiltered batch before any per-record
            ' processing.
            If g_frmMuster IsNot Nothing Then g_frmMuster.HandleServerActivity(lstInfo)

            ' A single read-only connection is opened for the whole batch and shared by every
            ' AddSingleRecordToGrid call. An exception from Open is not caught by the per-record
            ' Try below.
            Dim cnTemp As DbConnection = NewDBConnection(g_sConn & ReadOnlyString, DB_TYPES.XPRESSENTRY)
            cnTemp.Open()


            Dim index As Integer = 0

            For Each objInfo As ActivityData In lstInfo
                Try
                    ' A reader record with no logged_out_at requests a reader-colour refresh; one
                    ' with a logout time requests an activity tree reload instead.
                    If TypeOf objInfo Is ReaderActivityData Then
                        If CType(objInfo, ReaderActivityData).logged_out_at Is Nothing Then
                            bUpdateReaders = True
                        Else
                            bUpdateAlarms = True
                        End If
                    End If

                    If TypeOf objInfo Is BadgeActivityData Then
                        ' The cutoff is recomputed for each badge record from the recent-activity
                        ' time setting, and only records newer than it reach the grid.
                        Dim dtCutoff As DateTime = ConvertCboFilterIndexToDate(My.Settings._recent_activity_time_constant)
                        'update recent activity grid
                        If objInfo.timestamp > dtCutoff Then
                            ' The fourth argument is True only for the final element of the list.
                            ' For a batch of three, only the call with index 2 passes True.
                            AddSingleRecordToGrid(dgvRecentAct, objInfo, True, index = lstInfo.Count - 1, cnTemp, Nothing)
                            lblAHNewRecords.Visible = True
                        End If

                        If objInfo.timestamp > dtCutoff Then bUpdateRecents = True

                    End If
                Catch ex As Exception
                    ' A failure on one record shows a message box and the loop continues with the
                    ' next record. index is still incremented afterwards, so the last-element test
                    ' above stays aligned with the list.
                    MsgBox(GetLocalizedResource("frmMain_2556_Error_Updating_Views_") & ex.Message)
                End Try

                index += 1

            Next

            'Only keep so many records in dgv
            If dgvRecentAct.Rows.Count > My.Settings._recent_activity_max_records Then
                dgvRecentAct.SuspendLayout()
                While dgvRecentAct.Rows.Count > My.Settings._recent_activity_max_records
                    dgvRecentAct.Rows.RemoveAt(dgvRecentAct.Rows.Count - 1)  'remove bottom row
                End While
                dgvRecentAct.ResumeLayout()
            End If

            cnTemp.Close()
            cnTemp.Dispose()

            ' These refreshes run after the connection is closed, so they do not hold it open.
            If bUpdateAlarms Then
                LoadActivityTreeView()
            End If

            If bUpdateRecents Then
                Me.UpdateDisplay(False)
            End If

            If bUpdateReaders Then
                Me.UpdateColorOfReaderNodes(Nothing)
            End If

            If bUpdateMessages Then
                'clear message alert
                Me.UpdateMessagesAlert()

                'Load messages
                Me.LoadMessagesTab()
            End If
        End If
    End Sub
#End Region

#Region "Zones Handling"
    Public Delegate Sub UserZoneChangedHandlerDelegate(ByVal lstInfo As List(Of UserLastZoneData))
    ''' <summary>
    ''' Zone changes are only forwarded when the muster form exists; otherwise the list is dropped.
    ''' </summary>
    Public Sub UserZoneChangedHandler(ByVal lst As List(Of UserLastZoneData))
        If InvokeRequired Then
            Me.BeginInvoke(New UserZoneChangedHandlerDelegate(AddressOf UserZoneChangedHandler), lst)
            Return
        End If

        If g_frmMuster IsNot Nothing Then g_frmMuster.UserZoneChangedHandler(lst)

    End Sub
#End Region

#Region "Action History Handling - SENT FROM USER FORM"
    Public Delegate Sub UserHistoryClickedDelegate(ByVal sUserId As String)
    Public Sub UserHistoryClicked(ByVal sUserId As String)
        If InvokeRequired Then
            Me.BeginInvoke(New UserHistoryClickedDelegate(AddressOf UserHistoryClicked), sUserId)
            Return
        End If
        ' The id is stored before the tab switch, because assigning SelectedTab raises the tab
        ' control's selection events synchronously.
        m_sEmpIDToViewHistoryOf = sUserId
        tcMainTabs.SelectedTab = tabActivityHistory
    End Sub
#End Region

#Region "Alarm History Handling - SENT FROM Alarm FORM"
    Public Delegate Sub AlarmUpdatedDelegate(ByVal lst As List(Of AlarmActivityData))
    Public Sub AlarmUpdated(ByVal lst As List(Of AlarmActivityData))
        If InvokeRequired Then
            Me.BeginInvoke(New AlarmUpdatedDelegate(AddressOf AlarmUpdated), lst)
            Return
        End If

        ' Only the alarm count is refreshed; the list itself is not used here.
        UpdateAlarmsCount()
    End Sub
#End Region

#Region "Error Messages"
    Public Delegate Sub ShowErrorMessageDelegate(ByVal smsg As String)
    Public Sub ShowErrorMessage(ByVal smsg As String)
        If InvokeRequired Then
            Me.BeginInvoke(New ShowErrorMessageDelegate(AddressOf ShowErrorMessage), smsg)
            Return
        End If

        OpenErrorMsg(smsg, Logging.LOG_TYPE.ERROR_NORMAL)

    End Sub
#End Region

#Region "Reader Change Handler"
    Public Delegate Sub ReaderStreamDelegate(ByVal rData As ReaderData)
    Public Sub ReaderStreamConnected(ByVal rData As ReaderData)
        If InvokeRequired Then
            Me.BeginInvoke(New ReaderStreamDelegate(AddressOf ReaderStreamConnected), rData)
            Return
        End If

    End Sub

    Public Sub ReaderStreamDisconnected(ByVal rData As ReaderData)
        If InvokeRequired Then
            Me.BeginInvoke(New ReaderStreamDelegate(AddressOf ReaderStreamDisconnected), rData)
            Return
        End If

    End Sub

    Public Delegate Sub ReaderChangeDelegate(ByVal rRdr As ReaderData)

    Public Sub ReaderDoorChanged(ByVal rdr As ReaderData)
        If InvokeRequired Then
            Me.BeginInvoke(New ReaderChangeDelegate(AddressOf ReaderDoorChanged), rdr)
            Return
        End If
        ' Acts only while the main tab is showing and the equipment root node has been built. It
        ' searches that subtree for the reader node matching the reader's id.
        If tcMainTabs.SelectedTab Is tabMain AndAlso g_EquipmentTreeNode IsNot Nothing Then
            FindNodeByTypeAndTag(g_EquipmentTreeNode, TREEVIEW_NODE.READER, rdr.id)
        End If
    End Sub
    Public Sub ReaderChanged(ByVal rdr As ReaderData)
        If InvokeRequired Then
            Me.BeginInvoke(New ReaderChangeDelegate(AddressOf ReaderChanged), rdr)
            Return
        End If
    End Sub
#End Region

#Region "Handle Service Status Change"
    Public Delegate Sub DisplayServiceStateDelegate(ByVal oState As Integer, ByVal sErr As String)

    ''' <summary>
    ''' Updates the service status label. Static iLastState starts at -1 so the first call always
    ''' applies. A repeated call with the same state skips all UI work, including the tooltip, so a
    ''' second ERROR with different text keeps the first error's tooltip.
    ''' </summary>
    Public Sub DisplayServiceState(ByVal oState As Integer, ByVal sErr As String)
        If InvokeRequired Then
            Me.BeginInvoke(New DisplayServiceStateDelegate(AddressOf DisplayServiceState), oState, sErr)
            Return
        End If

        Static iLastState As Integer = -1
        If iLastState <> oState Then
            iLastState = oState
            ' The tooltip is cleared on every state change, so only the ERROR case leaves text in
            ' it, and tsServiceStatus_Click relies on that text.
            tsServiceStatus.ToolTipText = ""

            Select Case oState
                Case SERVICE_STATES.RUNNING_LOCAL
                    tsServiceStatus.ForeColor = Color.DarkGreen
                    tsServiceStatus.Text = GetLocalizedResource("frmMain_15973_Service_Running_Locally")
                Case SERVICE_STATES.RUNNING_REMOTE
                    tsServiceStatus.ForeColor = Color.Blue
                    tsServiceStatus.Text = GetLocalizedResource("frmMain_15976_Service_Running_on_") & My.Settings.SynchronizerMachineName
                ' EXIT is shown in red, like an error, since the service is no longer running.
                Case SERVICE_STATES.EXIT
                    tsServiceStatus.ForeColor = Color.Red
                    tsServiceStatus.Text = GetLocalizedResource("frmMain_15979_Service_Error")
                Case SERVICE_STATES.ERROR
                    tsServiceStatus.ForeColor = Color.Red
                    tsServiceStatus.Text = GetLocalizedResource("frmMain_15979_Service_Error")
                    tsServiceStatus.ToolTipText = sErr '5/23/2020 show error in tooltip
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Shows details only when the tooltip holds non-blank text, which happens only after an ERROR
    ''' state that came with a message.
    ''' </summary>
    Private Sub tsServiceStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If tsServiceStatus.ToolTipText.Trim.Length > 0 Then
            MsgBox(tsServiceStatus.ToolTipText, MsgBoxStyle.OkOnly, GetLocalizedResource("frmMain_16162_Details_of_Service_Error") & vbNewLine & tsServiceStatus.ToolTipText.Trim)
        End If
    End Sub
#End Region

#Region "Sync Status"
    Public Delegate Sub SyncStatusChangedDelegate(ByVal DMGuid As Guid, ByVal st As modXPEModelDataTypes.SyncType, ByVal bRunning As Boolean, ByVal bupdate As Boolean)
    ''' <summary>
    ''' Records whether one kind of sync is running, then redraws all four sync labels. A SyncType
    ''' not listed leaves every flag unchanged but still triggers the redraw.
    ''' </summary>
    Public Sub SyncStatusChanged(ByVal DMGuid As Guid, ByVal st As modXPEModelDataTypes.SyncType, ByVal bRunning As Boolean, ByVal bupdate As Boolean)
        If InvokeRequired Then
            Me.BeginInvoke(New SyncStatusChangedDelegate(AddressOf SyncStatusChanged), DMGuid, st, bRunning, bupdate)
            Return
        End If

        Select Case st
            Case modXPEModelDataTypes.SyncType.Full
                m_bFullSyncRunning = bRunning
            Case modXPEModelDataTypes.SyncType.Partial
                m_bPartialSyncRunning = bRunning
            Case modXPEModelDataTypes.SyncType.ZoneOccupancy
                m_bOccupancySyncRunning = bRunning
            Case modXPEModelDataTypes.SyncType.Activity
                m_bActivitySyncRunning = bRunning
        End Select

        ShowImportStatus()
    End Sub

    Private Sub ShowImportStatus()

        ' The sync labels and their separator are shown only when at least one data manager is
        ' configured. A running sync is highlighted in lime green and an idle one is transparent.
        If g_Settings.DataManagerSettingsList.Count > 0 Then
            Me.tsLblActivitySync.Visible = True
            Me.tsLblOccupancySync.Visible = True
            Me.tsLblPartial.Visible = True
            Me.tsLblFull.Visible = True
            Me.tsSeparator1.Visible = True
            If m_bActivitySyncRunning Then
                Me.tsLblActivitySync.BackColor = Color.LimeGreen
            Else
                Me.tsLblActivitySync.BackColor = Color.Transparent
            End If
            If m_bOccupancySyncRunning Then
                Me.tsLblOccupancySync.BackColor = Color.LimeGreen
            Else
                Me.tsLblOccupancySync.BackColor = Color.Transparent
            End If
            If m_bPartialSyncRunning Then
                Me.tsLblPartial.BackColor = Color.LimeGreen
            Else
                Me.tsLblPartial.BackColor = Color.Transparent
            End If
            If m_bFullSyncRunning Then
                Me.tsLblFull.BackColor = Color.LimeGreen
            Else
                Me.tsLblFull.BackColor = Color.Transparent
            End If
        Else
            Me.tsLblActivitySync.Visible = False
            Me.tsLblOccupancySync.Visible = False
            Me.tsLblPartial.Visible = False
            Me.tsLblFull.Visible = False
            Me.tsSeparator1.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' A full sync asks for confirmation first, while the partial, occupancy and activity labels
    ''' below start their sync immediately on double-click. All four pass Guid.Empty.
    ''' </summary>
    Private Sub tsLblFull_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If MsgBox(GetLocalizedResource("frmMain_16938_This_will_run_a_full_sync_Press_Yes_to_Continue"), MsgBoxStyle.YesNo, GetLocalizedResource("frmMain_16938_1_Are_you_sure")) = MsgBoxResult.Yes Then
            XPE_DataManagerFullSync(Guid.Empty)
        End If
    End Sub
    Private Sub tsLblPartial_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        XPE_DataManagerPartialSync(Guid.Empty)
    End Sub

    Private Sub tsLblOccupancySync_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        XPE_DataManagerOccupancySync(Guid.Empty)
    End Sub

    Private Sub tsLblActivitySync_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        XPE_DataManagerActivitySync(Guid.Empty)
    End Sub

#End Region

#Region "Form Methods - DB - Read Write Procedures"
    Public Sub New()
        ' Both exception handlers are registered before any controls are created.
        AddHandler Application.ThreadException, AddressOf OnThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionEventRaised

        'This call is required by the designer.
        Me.m_bLoadingForm = True

        InitializeComponent()


        ' Right-to-left layout is applied only after InitializeComponent, because it needs the
        ' controls to exist.
        ApplyRTL()


        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub OnThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' Appends the exception text, with 25 passed as the depth argument, to a log file on the
        ' user's desktop. If writing fails, the write error is shown instead, but the notice below
        ' still appears.
        Dim sLog As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "XPressEntryError.txt")
        Try
            Using sw As IO.StreamWriter = New IO.StreamWriter(sLog, True)
                sw.WriteLine(GetExceptionText(e.Exception, 25))
                sw.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' MessageBox.Show runs a modal message loop, so another UI exception can re-enter this
        ' handler while the box is open. The static flag lets that nested call still write the log
        ' but stops it from stacking a second dialog.
        Static bInsideEvent As Boolean = False
        If Not bInsideEvent Then
            bInsideEvent = True
            MessageBox.Show(GetLocalizedResource("frmMain_13008_Unexpected_Application_Error__Log_saved_to_desktop_file") & vbNewLine & sLog & vbNewLine & GetLocalizedResource("frmMain_13009_Please_email_this_file_to_supportralvariacom_and_describe_what_you_were_doing"))
            bInsideEvent = False
        End If

    End Sub

    Public Sub UnhandledExceptionEventRaised(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        ' Logs only when the runtime is terminating. TryCast yields Nothing when the thrown object
        ' is not an Exception, and that Nothing is passed on to GetExceptionText.
        If e.IsTerminating Then
            Dim sLog As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "XPressEntryError.txt")
            Try
                Using sw As IO.StreamWriter = New IO.StreamWriter(sLog, True)
                    sw.WriteLine(Ralvaria.Utilities.modGeneral.GetExceptionText(TryCast(e.ExceptionObject, Exception), 25))
                    sw.Close()
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            ' Same re-entrancy guard as OnThreadException, kept as a separate static local for
            ' this method.
            Static bInsideEvent As Boolean = False
            If Not bInsideEvent Then
                bInsideEvent = True
                MessageBox.Show(GetLocalizedResource("frmMain_13031_Critical_Application_Error__Log_saved_to_desktop_file") & vbNewLine & sLog & vbNewLine & GetLocalizedResource("frmMain_13009_Please_email_this_file_to_supportralvariacom_and_describe_what_you_were_doing"))
                bInsideEvent = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: confirm exit, close child forms, stop report servers, record the
    ''' shutdown time, then save layout settings. Answering No cancels the close before anything is
    ''' touched.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not m_bOverrideExitMsgBox Then
            If MsgBox(GetLocalizedResource("frmMain_326_Are_you_sure_you_would_like_to_exit"), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
                Return
            End If
        End If

        ' Errors while closing child forms are ignored so the remaining shutdown steps still run.
        Try
            If frmManualEnterExit.Visible Then
                frmManualEnterExit.Close()
            End If
            If frmSettings1.Visible Then
                frmSettings1.Close()
            End If
        Catch ex As Exception

        End Try

        StopXPressReportsServers()

        'store last checked out time into server_activities table so we know when server was shut down
        Try
            ' Stamps the newest server_activities row with the current time, using the database's
            ' own row-limit syntax. On SQL Server the subquery is "SELECT TOP 1 id from
            ' server_activities ORDER BY timestamp DESC"; otherwise it ends with " LIMIT 1". Any
            ' failure is ignored so closing continues.
            Dim q As String = "UPDATE server_activities SET checked_in_at=NOW(),updated_at=NOW() WHERE id = (SELECT " & If(g_iConnType = DB_TYPES.SQLServer, "TOP 1 ", "") & "id from server_activities ORDER BY timestamp DESC" & If(g_iConnType = DB_TYPES.SQLServer, "", " LIMIT 1") & ")"
            Dim x As String = ""
            ExecuteNonQuery(q, x, Nothing, Nothing, 0)
        Catch ex As Exception

        End Try

        ' Saves the collapsed state and splitter distance of both split containers, then the
        ' window size and position. Save at the end writes all of them at once.
        My.Settings._ZonesDoorsHidden = SplConMain.Panel1Collapsed
        My.Settings._ActivityHidden = SplConMainFilterAndActivity.Panel1Collapsed
        My.Settings._splitcontainer_1_splitterdistance = SplConMain.SplitterDistance
        My.Settings._splitcontainer_2_splitterdistance = SplConMainFilterAndActivity.SplitterDistance


        'store window sizes
        My.Settings._frmMainHeight = Me.Height
        My.Settings._frmMainWidth = Me.Width
        My.Settings._frmMainLeft = Me.Left
        My.Settings._frmMainTop = Me.Top

        My.Settings.Save()

    End Sub
#End Region

End Class
