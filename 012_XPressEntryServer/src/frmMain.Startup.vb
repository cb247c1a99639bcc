' Runs the main form's startup and teardown and tries a Windows-account login. Load restores saved
' settings, builds the language list and reads command-line switches into globals and settings. It
' then lays out the window and loops until a database location loads from the INI. After a license
' check and the first-run questions, a second loop runs until the connection works, a settings
' object builds and the schema version matches, launching the database tool whenever the user must
' act. Each early exit sets m_bOverrideExitMsgBox and closes the form; once startup succeeds,
' logging and reports are hooked up and the form is refreshed.
Imports System.Data.Common
Imports System.Data.SQLite
Imports System.IO
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Email
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports XPressEntry

Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase

    ''' <summary>
    ''' Cleared again in frmMain_Disposed along with m_bUserEditingOwnInfo.
    ''' </summary>
    Dim m_bFillingFields As Boolean
    Dim m_bUserEditingOwnInfo As Boolean

    Friend WithEvents dgvActHistory As System.Windows.Forms.DataGridView
    Friend WithEvents HideOccupancyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideManwayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tslblOccupancy As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tscboLanguage As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsbtnShowError As System.Windows.Forms.ToolStripDropDownButton

    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Runs only once per user settings file: after Upgrade copies the previous version's
        ' values, the flag is saved as True so later starts skip this.
        If My.Settings.SettingsUpdated = False Then
            'THERE WAS NO USER SETTINGS FILE
            'COPY SETTINGS FROM LAST VERSION
            My.Settings.Upgrade()
            My.Settings.SettingsUpdated = True
            My.Settings.Save()
        End If

        ' sel_idx starts at 0, so the first culture is selected when the saved culture is not in
        ' the list; if several keys match, the last one wins.
        Dim ls As List(Of KeyValuePair(Of String, String)) = GetSupportedCultureNamesAndInfo()
        tscboLanguage.Items.Clear()
        Dim sel_idx As Integer = 0
        For w = 0 To ls.Count - 1
            Dim ik As KeyValuePair(Of String, String) = ls(w)
            tscboLanguage.Items.Add(New Ralvaria.Forms.ItemWithID(ik.Value, ik.Key))

            If ik.Key = My.Settings.SelectedAppCulture Then
                sel_idx = w
            End If
        Next

        tscboLanguage.SelectedIndex = sel_idx

        Dim bBuildDB As Boolean = False
        Dim sFolderPath As String = modGeneral.GetApplicationExecutablePath()

        Dim sPathToLicenseFile As String = sFolderPath & "xpress_entry_sample.db3"
        Dim sPathToTargetRoot As String = modGeneral.GetAndCreateAppDataPath(True)
        Dim sPathToCopyToDestination As String = sPathToTargetRoot & "xpress_entry_sample.db3"

        ' Every argument is tested against every switch by case-insensitive substring, so one
        ' argument can set several flags. The first element is the executable's own path and is
        ' scanned like the rest.
        If Environment.GetCommandLineArgs().Length > 0 Then
            For Each s As String In Environment.GetCommandLineArgs()
                If s.ToLower().Contains("debughttp") Then
                    g_bDebugHTTPServer = True
                    WriteHttpDebugData(DateAndTime.Now.ToLongDateString() + " Server Starting with debughttp enabled")
                End If
                If s.ToLower().Contains("debugrfid") Then
                    g_bDebugRFID = True
                End If
                If s.ToLower().Contains("debugbadgeprinting") Then
                    g_bDebugBadgePrinting = True
                End If
                If s.ToLower().Contains("servicesuccess") Then
                    g_bServiceSuccess = True
                End If
                If s.ToLower().Contains("serviceserver") Then
                    ' serviceserver and remoteserver= both write the synchronizer settings, so
                    ' whichever matching argument comes later wins.
                    My.Settings.SynchronizerMachineName = "localhost"
                    My.Settings.SynchronizerMethod = 1
                End If

                If s.ToLower().Contains("remoteserver=") Then
                    ' The whole argument is upper-cased before the prefix is removed, so
                    ' "remoteserver=host1" stores "HOST1".
                    My.Settings.SynchronizerMachineName = s.ToUpper.Replace("REMOTESERVER=", "")
                    My.Settings.SynchronizerMethod = 2
                End If

                'DB Options:
                If s.ToLower().Contains("readonly_enabled") Then
                    g_bReadOnly = True
                ElseIf s.ToLower().Contains("sqlite_journal_mode=") Then
                    ' Strings.Replace with CompareMethod.Text strips the prefix in any case but
                    ' keeps the value's own case, so "SQLite_Journal_Mode=WAL" gives "WAL".
                    g_sSQLiteDBJournalMode = Strings.Replace(s, "sqlite_journal_mode=", "", 1, -1, CompareMethod.Text)
                ElseIf s.ToLower().Contains("sqlite_locking_mode=") Then
                    g_sSQLiteDBLockingMode = Strings.Replace(s, "sqlite_locking_mode=", "", 1, -1, CompareMethod.Text)
                ElseIf s.ToLower().Contains("sqlite_synchronous=") Then
                    g_sSQLiteDBSynchronousMode = Strings.Replace(s, "sqlite_synchronous=", "", 1, -1, CompareMethod.Text)
                End If

                ' dbsetup must start the argument, unlike the other switches, which may appear
                ' anywhere in it.
                If s.ToLower().StartsWith("dbsetup") Then
                    bBuildDB = True
                End If

                If s.ToLower().Contains("dbfix") Or s.ToLower().Contains("fixdb") Or s.ToLower().Contains("force_migrate") Then
                    g_bRunCreateTableStatements = True
                End If

                If s.ToLower().Contains("forcetls1.2") Then
                    System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
                End If

                If s.ToLower().Contains("recentdbs") Then

                End If
            Next s
        End If

        ' Only the first form instance to load is kept as the global reference.
        If g_frmMainReference Is Nothing Then
            g_frmMainReference = Me
        End If

        ' The minimum panel sizes are set before the saved splitter distances are applied.
        Me.SplConMainFilterAndActivity.Panel1MinSize = 160
        Me.SplConMain.Panel1MinSize = 220
        Me.SplConMain.Panel2MinSize = 460
        Me.SplConMainFilterAndActivity.Panel2MinSize = 160

        Me.SplConMain.SplitterDistance = My.Settings._splitcontainer_1_splitterdistance
        Me.SplConMainFilterAndActivity.SplitterDistance = My.Settings._splitcontainer_2_splitterdistance
        HideManwayToolStripMenuItem.Checked = My.Settings._ZonesDoorsHidden
        HideOccupancyToolStripMenuItem.Checked = My.Settings._ActivityHidden
        Me.SplConMain.Panel1Collapsed = My.Settings._ZonesDoorsHidden
        Me.SplConMainFilterAndActivity.Panel1Collapsed = My.Settings._ActivityHidden
        ' The occupancy label follows the activity-panel hidden setting, not a separate setting of
        ' its own.
        tslblOccupancy.Visible = Not HideOccupancyToolStripMenuItem.Checked

        tsbtnShowError.Visible = False
        Me.Height = My.Settings._frmMainHeight
        Me.Width = My.Settings._frmMainWidth
        Me.Top = My.Settings._frmMainTop
        Me.Left = My.Settings._frmMainLeft

        'DO NOT USE PRIMARY SCREEN DEFAULT
        'SEE IF FORM IS ON A SCREEN
        If Not IsOnScreen(Me) Then
            'NOT ON VISIBLE SCREEN
            'DEFAULT THEN ON PRIMARY
            Me.Left = 0
            ' Places the form at the height difference between the primary screen's bounds and its
            ' working area; 1080 minus 1040 gives Top = 40. The corrected position is saved so the
            ' next start restores it.
            Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
            My.Settings._frmMainLeft = Me.Left
            My.Settings._frmMainTop = Me.Top
            My.Settings.Save()
        End If


        Dim sErrConn As String = ""
        UpdateSplashStatus(GetLocalizedResource("frmMain_626_Starting_XPressEntry"))


        ' The dbsetup switch opens the database tool before any INI or connection check; if the
        ' tool returns False, startup stops here.
        If bBuildDB Then
            MakeSplashVisible(False)
            If Not LaunchDatabaseTool(True, True, True) Then
                Me.m_bOverrideExitMsgBox = True
                Me.Close()
                Exit Sub
            End If
        End If

        Dim bIniExists As Boolean
        Dim bDBLocFail As Boolean = False
        ' Repeats until the INI yields a database location. bDBLocFail makes sure the first-run
        ' message shows once, and later decides whether the app-function questions are asked.
        Do


            MakeSplashVisible(True)
            UpdateSplashStatus(GetLocalizedResource("frmMain_650_Loading_INI_Settings"))
            bIniExists = TryLoadDatabaseLocationFromGlobalINI(sErrConn)

            If bIniExists = True Then
                Exit Do
            End If

            If bDBLocFail = False Then
                MsgBox(GetLocalizedResource("frmMain_741_This_appears_to_be_the_first_time_XPressEntry_has_been_run") + vbCrLf + GetLocalizedResource("frmMain_742_We_first_need_to_set_the_location_of_your_database"), MsgBoxStyle.Information, GetLocalizedResource("frmMain_742_1_Setup_XPressEntry"))
                bDBLocFail = True
            End If
            MakeSplashVisible(False)

            If Not LaunchDatabaseTool(True, True, True) Then
                Me.m_bOverrideExitMsgBox = True
                Me.Close()

                Exit Sub
            End If

        Loop

        ' The About box gives the user a chance to register, so the license flag is checked again
        ' once the box closes.
        If g_bLicenseValid = False Then
            Dim sText As String = GetLocalizedResource("frmMain_822_This_is_an_unregistered_version_of_XPressEntry") + vbCrLf
            frmMsgBox.MessageBox(sText, MsgBoxStyle.OkOnly, 25)
            frmAboutBox.ShowDialog()
            If Not g_bLicenseValid Then
                UpdateSplashStatus(sText)
                Me.m_bOverrideExitMsgBox = True
                Me.Close()
                Exit Sub
            End If
        End If

        frmSplashScreen.UpdateSplashStatic()

        UpdateSplashStatus(GetLocalizedResource("frmMain_689_Setting_Up_Service_Communications"))

        UpdateSplashStatus(GetLocalizedResource("frmMain_722_Checking_Database_Connection_"))
        Dim sCurrentMainAppFunct As String = ""
        Dim bAlreadyHasAppFunction As Boolean = False
        ' An app function already stored in the settings is remembered so the first-run answers
        ' below cannot replace it.
        If Not g_Settings Is Nothing Then
            If Not String.IsNullOrEmpty(g_Settings.MainAppFunction) Then
                sCurrentMainAppFunct = g_Settings.MainAppFunction
                bAlreadyHasAppFunction = True
            End If
        End If


        ' The questions are asked only if this run also had no INI. FirstTimeAppRun is cleared and
        ' saved in either case.
        If My.Settings.FirstTimeAppRun Then
            MakeSplashVisible(False)

            If bDBLocFail Then

                Dim dmag_Choice As MsgBoxResult = MsgBox(GetLocalizedResource("frmMain_751_Will_you_being_viewing_Entry_and_Exit_activities_with_XPressEntry"), MsgBoxStyle.YesNo, GetLocalizedResource("frmMain_742_1_Setup_XPressEntry"))
                Dim dmag_Choice2 As MsgBoxResult = MsgBox(GetLocalizedResource("frmMain_752_Will_you_being_viewing_Muster_activities_with_XPressEntry"), MsgBoxStyle.YesNo, GetLocalizedResource("frmMain_742_1_Setup_XPressEntry"))
                ' Two Yes answers give "Entry / Exit,Muster", one Yes gives that single function,
                ' and two No answers leave the string empty.
                If dmag_Choice = MsgBoxResult.Yes AndAlso dmag_Choice2 = MsgBoxResult.Yes Then
                    sCurrentMainAppFunct = "Entry / Exit,Muster"
                ElseIf dmag_Choice = MsgBoxResult.Yes Then
                    sCurrentMainAppFunct = "Entry / Exit"
                ElseIf dmag_Choice2 = MsgBoxResult.Yes Then
                    sCurrentMainAppFunct = "Muster"
                Else

                    sCurrentMainAppFunct = ""
                End If
            End If

            My.Settings.FirstTimeAppRun = False
            My.Settings.Save()
        End If

        ' The INI is read again on every pass because the database tool launched below may have
        ' changed the location.
        Do
            MakeSplashVisible(True)
            UpdateSplashStatus(GetLocalizedResource("frmMain_722_Checking_Database_Connection_"))
            bIniExists = TryLoadDatabaseLocationFromGlobalINI(sErrConn)

            If TryDBConnection(g_sConn, sErrConn, g_iConnType) = False Then

                MakeSplashVisible(False)
                If MsgBox(GetLocalizedResource("frmMain_779_Could_Not_Connect_to_XPressEntry_Database") & vbCrLf & g_sConn & vbCrLf & sErrConn & vbCrLf & GetLocalizedResource("frmMain_780_Would_you_like_to_set_the_connection_manually__No_will_exit_the_application"), MsgBoxStyle.YesNo, GetLocalizedResource("frmMain_781_XPressEntry_Database_Connection_Error")) = MsgBoxResult.Yes Then
                    If LaunchDatabaseTool(True, True, True) Then
                        Continue Do
                    End If
                End If

                Me.m_bOverrideExitMsgBox = True
                Me.Close()

                Exit Sub
            Else


                ' Static keeps the count across loop passes. Failures 1 to 3 retry the connection,
                ' and the fourth closes the form; a success resets the count to 0.
                Static nCrashCount As Integer
                Try
                    g_Settings = New cProgramSettings(New cDb(modDatabase.g_sConn, cDb.GetDbConnNameType(modDatabase.g_iConnType)))
                Catch ex As Exception
                    nCrashCount += 1
                    DatabaseLogger.AddToDatabaseLog("Creating Initial Settings Error: " + modGeneral.GetExceptionText(ex, 25), LOG_TYPE.ERROR_MESSAGE)
                    If nCrashCount < 4 Then
                        Continue Do
                    End If

                    Me.m_bOverrideExitMsgBox = True
                    Me.Close()

                    Exit Sub
                End Try
                nCrashCount = 0

                UpdateSplashStatus(GetLocalizedResource("frmMain_790_Ensuring_Database_Tables_Exist"))

                ' Any difference between the stored and the highest known database version, in
                ' either direction, requires migration. After the tool runs, the loop reconnects
                ' and checks again.
                If (GetMaxDBVersion() <> g_Settings.DBVersion) Then
                    If frmMsgBox.MessageBox("Database Migration is Needed. Launching database migration tool!", MsgBoxStyle.OkCancel, 20, Color.Black, Color.Yellow, Color.Yellow, Nothing, 10) = MsgBoxResult.Cancel Then
                        frmMsgBox.MessageBox("Database Migration Cancelled. Closing Application", MsgBoxStyle.OkOnly, 20, Color.Black, Color.Red, Color.Red, Nothing, 3)
                        Me.m_bOverrideExitMsgBox = True
                        Me.Close()
                        Exit Sub
                    End If
                    MakeSplashVisible(False)
                    If Not LaunchDatabaseTool(True, True, True) Then
                        Me.m_bOverrideExitMsgBox = True
                        Me.Close()
                        Exit Sub
                    End If
                    Continue Do
                End If

                Exit Do
            End If
        Loop

        ' The chosen function is written only after g_Settings exists for a working database, and
        ' only if none was stored before.
        If (sCurrentMainAppFunct <> "") And Not bAlreadyHasAppFunction Then
            g_Settings.MainAppFunction = sCurrentMainAppFunct
        End If


        ' The log queue handler gets its own cDb built from the same connection string and type.
        LogQueueHandler.SetLogProcessedHandler(AddressOf ServerLogActivity, New cDb(modDatabase.g_sConn, cDb.GetDbConnNameType(modDatabase.g_iConnType)), modDatabase.g_sPathData)

        modDatabase.m_writeLogDelegate = New Ralvaria.Utilities.Logging.WriteLogDelegate(AddressOf Ralvaria.Utilities.Logging.DatabaseLogger.AddToDatabaseLog)

        g_xpr = New XPressReports.cXPressReports()
        InitializeXPressReportsForXPE(False)

        ' If the refresh fails, Close is called but the method does not return, so the remaining
        ' lines still run.
        If RefreshFormAfterSetDBLocation(True) Then
            XPE_UpdateCachedVersionsResponse()
        Else
            Me.m_bOverrideExitMsgBox = True
            Me.Close()
        End If


        m_bLoadingForm = False
        ' DoubleBuffered is not public on DataGridView, so it is set through reflection on the
        ' instance.
        dgvActHistory.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(dgvActHistory, True, Nothing)

    End Sub

    ''' <summary>
    ''' Any exception during cleanup is caught and ignored, so a locked temp file does not surface
    ''' when the form is disposed.
    ''' </summary>
    Private Sub frmMain_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try

            sRoot = ""
            sStart = ""
            m_bFillingFields = False
            m_bUserEditingOwnInfo = False

            If New DirectoryInfo(GetWindowsTempPath() & "XPressEntry/").Exists Then
                ' Deletes the XPressEntry temp folder recursively, with all of its contents.
                Directory.Delete(GetWindowsTempPath() & "XPressEntry/", True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The body is empty, so any DataGridView data error routed here is ignored.
    ''' </summary>
    Private Sub handleDatagridDataErrors(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)

    End Sub

    ''' <summary>
    ''' Looks up the current Windows account's SID among the user logins. A login is accepted only
    ''' if exactly one row matches and the service client can be created. In every other case, the
    ''' login is cleared and the form shows the logged-out state.
    ''' </summary>
    Private Sub AttemptAutoLoginFromSID()
        Dim winIdentity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim winName As String = winIdentity.Name
        Dim winSID As String
        Try
            winSID = winIdentity.User.Value
        Catch ex As NotImplementedException
            ' The runtime has no SID (Mono): as when no login matches it.
            LoggedInUser.ClearLogin()
            SetLoginInfoToForm(False)
            Return
        End Try


        Dim lsTest3Par As New List(Of DbParameter)
        ' The SID is the only query parameter; the size -1 is passed through to NewDbParameter.
        lsTest3Par.Add(NewDbParameter("sid", DbType.String, winSID, -1))

        Dim sErr As String = ""

        modLoggedInUser.SQL_USERS_LOGIN_FROM_SID()

        Dim rows As DataTable = GetDataTableBySQL(modLoggedInUser.SQL_USERS_LOGIN_FROM_SID(), lsTest3Par, Nothing, Nothing, sErr)
        ' No rows, several rows or a failed query all fall to the Else branch and clear the login.
        If Not rows Is Nothing AndAlso rows.Rows.Count = 1 Then
            ' The client is created with empty user name and password strings; if that fails, the
            ' matched login is still discarded.
            If CreateOrUpdateXPEAPIServiceClient(My.Settings.SynchronizerMachineName, "", "", My.Settings.ValidateServiceCertificate, My.Settings.ServiceCertificateIdentity, sErr, False) Then
                ' An expired password counts as a failed login: the login is cleared and the form
                ' shows the logged-out state.
                If LoggedInUser.IsPasswordExpired() Then
                    sErr = "You need to reset your password."

                    LoggedInUser.ClearLogin()
                    SetLoginInfoToForm(False)
                Else
                    SetLoginInfoToForm(True)
                End If
            Else
                LoggedInUser.ClearLogin()
                SetLoginInfoToForm(False)
            End If
        Else
            LoggedInUser.ClearLogin()
            SetLoginInfoToForm(False)
        End If

    End Sub

End Class
