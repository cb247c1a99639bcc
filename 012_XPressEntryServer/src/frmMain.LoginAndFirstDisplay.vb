' Brings the main server form from a newly set database location to a working state. It checks
' whether any admin account exists, starts or joins the API services, and logs the user in, either
' automatically or through the login form. It then fills the grids and filter controls from saved
' user settings and starts the display and check-in timers. With no admin present, it makes sure a
' company row exists and opens the edit tab for first-time setup. SetLoginInfoToForm is passed to
' the login form as a callback, from both startup and LogInOut, to adjust tabs, menu text and the
' title. The shortcuts and menu toggles share fields such as g_frmAddEditInfo and m_bLoadingForm.
#Region "imports"
Imports System.Data.Common
Imports System.IO
Imports DataManagerBase
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Forms
Imports XPressEntry
Imports XPressEntryAPIServiceInterface
Imports Ralvaria.Utilities
Imports XPressEntryForms

#End Region

Partial Public Class frmMain
    Inherits frmRTLBase

    ''' <summary>
    ''' Returns True when login succeeded, or, with no admins, when a company exists or was just
    ''' inserted. Returns False on failed login, failed company insert or a first critical error. A
    ''' repeated critical error returns True, skipping both close and title. bLoading only controls
    ''' the splash screen updates.
    ''' </summary>
    Public Function RefreshFormAfterSetDBLocation(bLoading As Boolean) As Boolean
        Dim bResult As Boolean = False

        Dim sResultMessage As String = ""

        If bLoading Then MakeSplashVisible(True)
        ' Contains on the argument collection matches whole arguments, so only the exact switch
        ' "-UseAppPathForData" sets the flag.
        bUseAppPathForData = My.Application.CommandLineArgs.Contains("-UseAppPathForData")

        If bLoading Then UpdateSplashStatus(GetLocalizedResource("frmMain_1191_Checking_DB_For_Admins"))
        ' This flag decides two things: whether a login is required below, and whether the
        ' first-admin setup branch runs near the end.
        m_bDBContainsAdminUser = modDatabase.DoAnyAdminsExist("Select COUNT(*) FROM logins INNER JOIN roles ON logins.role_id = roles.id WHERE roles.is_admin <> 0")

        If bLoading Then UpdateSplashStatus(GetLocalizedResource("frmMain_1198_Connecting_to_XPE_Service"))
        ' sResultMessage is filled by the call and reused in the log and status display; only
        ' SomeError is logged, and only RunningLocal joins the local services.
        Dim APIState As APIServicesState = StartupOrConnectToXPEServices(sResultMessage)
        If APIState = APIServicesState.SomeError Then AddToAppSpecificDatabaseLog(GetLocalizedResource("frmMain_1213_Error_Connecting_to_Service") & sResultMessage, Ralvaria.Utilities.Logging.LOG_TYPE.ltError)
        DisplayServiceState(CType(APIState, Integer), sResultMessage)
        If APIState = APIServicesState.RunningLocal Then JoinLocalServices()

        ' The UDF list is loaded once here and later handed to each frmAddEditInfo created by the
        ' keyboard shortcuts.
        g_UDFs = GetListOfUDFs(Nothing, Nothing)

        If m_bDBContainsAdminUser Then
            ' Auto-login runs first; the login dialog is shown only if the resulting user can
            ' neither view nor log in, with the splash hidden so it does not cover the dialog.
            AttemptAutoLoginFromSID()

            If LoggedInUser.CanView() OrElse LoggedInUser.CanLogin Then
                bResult = True
            Else
                MakeSplashVisible(False)

                bResult = frmLogin.ShowFormLogin(AddressOf SetLoginInfoToForm) <> 0
            End If

            ' The splash is shown again after the login dialog closes so the remaining status
            ' updates stay visible.
            If bLoading Then MakeSplashVisible(True)
        End If

        ' With admins present, a failed login stops here before any grid loading, timers or
        ' service-start logging happen.
        If m_bDBContainsAdminUser AndAlso Not bResult Then Return False

        'Set the main form and application function
        If g_Settings.MainAppFunction <> "" Then
            If bLoading Then UpdateSplashStatus(GetLocalizedResource("frmMain_966_Setting_Main_Form_View"))
            SetMainFormView()
        End If

        cboAHMaxRecords.SelectedIndex = 0

        Dim bCloseForm As Boolean = False

        Try
            ' The form stays disabled while loading; the Finally block re-enables it on every exit
            ' path, including the early Return True in the Catch.
            Me.Enabled = False
            Dim sError As String = ""
            FindOrCreateServerReader()

            If bLoading Then UpdateSplashStatus(GetLocalizedResource("frmMain_992_Converting_Pictures_to_Thumbnails_where_needed"))
            sError = ""
            ' Thumbnail conversion reports its progress into the splash label and uses the size
            ' and quality from g_Settings.
            modDatabaseXPE.ConvertPicturesToThumbnails(sError, frmSplashScreen.lblProgress, iThumbSIZE:=g_Settings.ThumbnailSize, iThumbQuality:=g_Settings.ThumbnailQuality, cbUpdateUI:=AddressOf UpdateUI)

            If bLoading Then UpdateSplashStatus(GetLocalizedResource("frmMain_996_Loading_Initial_Datagrid"))

            ' The recent-activity grid is filled from the saved time filter, row limit and image
            ' flag; the scroll reset is guarded because setting FirstDisplayedScrollingRowIndex on
            ' a grid with no rows throws.
            LoadDataGrid(Nothing, dgvRecentAct, ConvertCboFilterIndexToDate(My.Settings._recent_activity_time_constant), "", My.Settings._recent_activity_max_records, My.Settings._display_recent_activity_images)
            If dgvRecentAct.Rows.Count > 0 Then dgvRecentAct.FirstDisplayedScrollingRowIndex = 0

            If bLoading Then UpdateSplashStatus(GetLocalizedResource("frmMain_1004_Filling_Filters_and_Settings"))
            chkShowImagesFilteredAct.Checked = My.Settings._display_filtered_activity_images
            chkShowImagesRecentAct.Checked = My.Settings._display_recent_activity_images
            txtRecentMaxRecords.Text = My.Settings._recent_activity_max_records.ToString
            ' The list view and the grid are mutually exclusive: with images enabled,
            ' lsvFilteredAct is shown and dgvFilteredAct hidden, and the reverse otherwise.
            lsvFilteredAct.Visible = My.Settings._display_filtered_activity_images
            dgvFilteredAct.Visible = Not My.Settings._display_filtered_activity_images

            lblRecentAct.Text = GetLocalizedResource("frmMain_1010_Activity_Occurring_in_Last_") & GetNameFromCboFilterIndex(My.Settings._recent_activity_time_constant)
            ' Item 1 of cboFilterView is replaced in place, so the combo must already hold at
            ' least two items; its text embeds the saved filter period name.
            cboFilterView.Items(1) = GetLocalizedResource("frmMain_1013_Activity") & " (" & GetNameFromCboFilterIndex(My.Settings._filter_activity_time_constant) & ")"
            cboFilterView.SelectedIndex = My.Settings._display_filter_activity

            trvZonesDoors.SelectedNode = g_EquipmentTreeNode

            mnuMenuIcons.Checked = My.Settings._MenuIconsVisible
            ShowMenuItems(My.Settings._MenuIconsVisible)

            Try
                ' A stored -1 maps to fixed indices, 3 here and 5 for the recent filter below; any
                ' other value is used directly as the index, and an out-of-range value is
                ' swallowed, leaving the combo unchanged.
                If My.Settings._filter_activity_time_constant = -1 Then
                    cboFilteredTimeFilter.SelectedIndex = 3
                Else
                    cboFilteredTimeFilter.SelectedIndex = My.Settings._filter_activity_time_constant
                End If
            Catch ex As Exception
            End Try


            Try
                If My.Settings._recent_activity_time_constant = -1 Then
                    cboRecentFilterTime.SelectedIndex = 5
                Else
                    cboRecentFilterTime.SelectedIndex = My.Settings._recent_activity_time_constant
                End If
            Catch ex As Exception
            End Try

            ' The node tooltip appears after 300 ms and reappears immediately when moving between
            ' nodes.
            NodeToolTip = New ToolTip
            NodeToolTip.InitialDelay = 300
            NodeToolTip.ReshowDelay = 0

            If bLoading Then UpdateSplashStatus(GetLocalizedResource("frmMain_1106_Updating_Initial_Display"))
            UpdateMessagesAlert()
            UpdateAlarmsCount()

            'logs the server startup in the server_activities table
            sError = "INSERT INTO server_activities (timestamp,created_at,updated_at) VALUES (NOW(),NOW(),NOW())"
            ' sError is reused to hold the SQL text; each successful pass through loading records
            ' one server_activities row stamped with the database's NOW().
            modDatabase.ExecuteNonQuery(sError, "")

            'initialize the mouse-over highlight of the controls
            AddHighlightHandlers(Me.Controls)

            'Set the nct.config values for doors, zones, and users
            SetNCDoorsText()
            SetNCZonesText()
            SetNCUsersText()

            'checks the rmi socket connection every 60 seconds
            tmrCheckin.Enabled = True
            tmrCheckin.Interval = 60000

            ' Clearing m_bLoadingForm before UpdateDisplay and the display timer lets handlers
            ' such as mnuMenuIcons_Click respond from this point on.
            m_bLoadingForm = False
            UpdateDisplay(False)

            'start updating the display
            tmrUpdateDisplay.Enabled = True

            If bLoading Then frmSplashScreen.CloseSplash(500)
            ' First-time setup: with no admin account yet, a company row is ensured and the edit
            ' tab is opened.
            If Not m_bDBContainsAdminUser Then
                Try
                    If Not DoAnyCompaniesExist() Then
                        Dim sCompanyName As String = ""
                        ' The prompt is prefilled with the localized sample company name, and a
                        ' blank answer falls back to that same name.
                        sCompanyName = frmInputBox.ShowInputForm(GetLocalizedResource("frmMain_1229_Enter_Company_Name"), False, GetLocalizedResource("frmMain_1229_1_Sample_Company"), "", DialogResult.OK, 312, 127, 0, -1)
                        If sCompanyName.Trim = "" Then sCompanyName = GetLocalizedResource("frmMain_1229_1_Sample_Company")

                        If sCompanyName.Trim <> "" Then
                            Dim lstParams As New List(Of DbParameter)
                            ' The name is passed as the @name parameter rather than concatenated
                            ' into the SQL text.
                            lstParams.Add(modDatabase.NewDbParameter("name", DbType.String, sCompanyName, -1))
                            Dim sSQL As String = "INSERT INTO companies (name,created_at,updated_at) VALUES (@name, NOW(),NOW())"
                            Try
                                ' A nonzero affected-row count counts as success; any failure,
                                ' returned or thrown, is reported in a message box with
                                ' sResultMessage.
                                bResult = modDatabase.ExecuteNonQuery(sSQL, lstParams, sResultMessage, Nothing, Nothing) <> 0
                            Catch ex As Exception
                                bResult = False
                                sResultMessage = "Error accessing database: " & ex.Message
                            End Try
                            If Not bResult Then MsgBox(sResultMessage, MsgBoxStyle.OkOnly)
                        End If
                    Else
                        bResult = True
                    End If
                Catch ex As Exception
                    bResult = False
                    sResultMessage = "Error accessing database: " & ex.Message
                    AddToAppSpecificDatabaseLog(GetExceptionText(ex, 25), Ralvaria.Utilities.Logging.LOG_TYPE.ltError)
                    MsgBox(sResultMessage, MsgBoxStyle.OkOnly)
                End Try

                tcMainTabs.SelectTab(tabEdit)
                ' This flag is set together with the edit tab selection whenever no admin user was
                ' found at startup.
                m_bDBAddingFirstAdmin = True
            End If

        Catch ex As Exception
            ' Exception details are appended to a text file on the desktop; if that write fails,
            ' only the write error is shown.
            Dim sFileLocation As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "XPressEntryError.txt")
            Try
                Using sw = New StreamWriter(sFileLocation, True)
                    sw.WriteLine(GetExceptionText(ex, 25))
                    sw.Close()
                End Using
            Catch ex1 As Exception
                MessageBox.Show(ex1.Message)
            End Try

            ' Static keeps this flag across calls. The first critical error shows the message,
            ' logs it and closes the form. Any later one returns True at once, though Finally
            ' still re-enables the form.
            Static sMessageDisplayed As Boolean = False
            If Not sMessageDisplayed Then
                sMessageDisplayed = True
                MessageBox.Show(GetLocalizedResource("frmMain_CriticalError1") & vbCrLf & sFileLocation & vbCrLf & GetLocalizedResource("frmMain_CriticalError2"))
                AddToAppSpecificDatabaseLog(GetExceptionText(ex, 25), Ralvaria.Utilities.Logging.LOG_TYPE.ltError)
                bCloseForm = True
            Else
                Return True
            End If

        Finally
            If bLoading Then UpdateSplashStatus(GetLocalizedResource("Done Loading"))
            Me.Enabled = True
        End Try

        If bCloseForm Then
            ' The override flag is set before Close, matching what LogInOut does when the login is
            ' cancelled.
            Me.m_bOverrideExitMsgBox = True
            Me.Close()
            Return False
        End If

        SetMainTitle()

        Return bResult
    End Function


    ''' <summary>
    ''' Builds the title from the product name, an Administrator marker, the major.minor.build
    ''' version and the license company. When a user is logged in, it adds the NCUser label and
    ''' their name, for example "(… User: name)"; the label is "User" when g_Settings is Nothing.
    ''' </summary>
    Public Sub SetMainTitle()
        Dim sName As String = NullToString(LoggedInUser.GetName, "")
        Dim sNCUser As String = "User"
        If g_Settings IsNot Nothing Then sNCUser = g_Settings.NCUser
        Me.Text = GetLocalizedResource("frmMain_1317_XPressEntry") & IIf(RunningAsAdmin, " (Administrator) ", "") & " - " & My.Application.Info.Version.Major & "." _
            & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & " - " & g_sLicenseCompany & If(sName = "", "", " " & "(" & GetLocalizedResource("frmMain_Logged_In_Logged_In_") & sNCUser & ": " & sName & ")")
    End Sub

    ''' <summary>
    ''' Only the top-left corner is tested against each screen's working area, which excludes
    ''' taskbars. A form whose corner is just off screen counts as off-screen, even when most of it
    ''' is visible.
    ''' </summary>
    Public Function IsOnScreen(ByVal form As Form) As Boolean
        For Each scr As Screen In Screen.AllScreens
            ' If the form's upper left corner is within any screen
            If scr.WorkingArea.Contains(New Point(form.Left, form.Top)) Then
                Return True
            End If
        Next
        ' If we haven't found any screen that contains the form's upper left corner, then
        ' the form is treated as off-screen.
        Return False
    End Function


    ''' <summary>
    ''' Ctrl+S and Ctrl+N act on a single shared edit form that is created on demand. The key is
    ''' always passed on to the base class, and its result is returned.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                                               ByVal keyData As System.Windows.Forms.Keys) _
                                               As Boolean
        If keyData = (Keys.Control Or Keys.S) Then
            If tcMainTabs.SelectedTab Is tabEdit Then

                ' see if we're already editing something, if not create a new edit form
                ' this is done to try and stop users from opening more than one edit form and possibly enter data into the wrong one
                If g_frmAddEditInfo Is Nothing Then
                    Dim sError As String = ""
                    ' A new edit form gets the server reader id and the shared UDF list, and its
                    ' CloseError handler is attached once per instance created.
                    Dim iReaderId As Integer = FindOrCreateServerReader()
                    g_frmAddEditInfo = New frmAddEditInfo(g_cXPEAPIServiceClient, g_Settings.AllVariables, iReaderId, sError, Me, g_UDFs, My.MySettings.Default)
                    AddHandler g_frmAddEditInfo.CloseError, AddressOf AcknowledgeErrorMsg
                End If

                ' call the save function
                g_frmAddEditInfo.btnSave_Click(Nothing, Nothing)
            End If
        End If

        If keyData = (Keys.Control Or Keys.N) Then
            If tcMainTabs.SelectedTab Is tabEdit Then
                If g_frmAddEditInfo Is Nothing Then
                    Dim sError As String = ""
                    Dim iReaderId As Integer = FindOrCreateServerReader()
                    g_frmAddEditInfo = New frmAddEditInfo(g_cXPEAPIServiceClient, g_Settings.AllVariables, iReaderId, sError, Me, g_UDFs, My.MySettings.Default)
                    AddHandler g_frmAddEditInfo.CloseError, AddressOf AcknowledgeErrorMsg
                End If
            End If
            ' Unlike Ctrl+S, Add New fires whenever an edit form exists, even when the edit tab is
            ' not selected.
            If g_frmAddEditInfo IsNot Nothing Then g_frmAddEditInfo.btnAddNew_Click(Nothing, Nothing)
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub AboutToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
        frmAboutBox.Show()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub LoginToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' The title is refreshed after the login cycle so it reflects the new user or the
        ' logged-out state.
        LogInOut()
        SetMainTitle()
    End Sub

    ''' <summary>
    ''' Updates the login menu text and the visible tabs according to the login state and the rights of the logged in user.
    ''' </summary>
    ''' <param name="bLoggedIn"></param>
    Public Sub SetLoginInfoToForm(ByVal bLoggedIn As Boolean)
        ' Edit rights or admin insert the edit tab before the server activity tab and the messages
        ' tab after activity history. View-only keeps edit but removes messages, and login-only
        ' removes both. Logging out changes only the menu text and leaves the tabs as they are.
        If bLoggedIn Then
            g_frmMainReference.mnuLogin.Text = GetLocalizedResource("frmMain_mnuLogin_Text_Logout")
            If LoggedInUser.IsAdmin OrElse LoggedInUser.CanEdit Then
                If Not tcMainTabs.TabPages.Contains(tabEdit) Then tcMainTabs.TabPages.Insert(tcMainTabs.TabPages.IndexOf(tabServerActivity), tabEdit)
                If Not tcMainTabs.TabPages.Contains(tabMessages) Then tcMainTabs.TabPages.Insert(tcMainTabs.TabPages.IndexOf(tabActivityHistory) + 1, tabMessages)
            ElseIf LoggedInUser.CanView Then
                If Not tcMainTabs.TabPages.Contains(tabEdit) Then tcMainTabs.TabPages.Insert(tcMainTabs.TabPages.IndexOf(tabServerActivity), tabEdit)
                tcMainTabs.TabPages.Remove(tabMessages)
            ElseIf LoggedInUser.CanLogin Then
                tcMainTabs.TabPages.Remove(tabEdit)
                tcMainTabs.TabPages.Remove(tabMessages)
            End If
        Else
            g_frmMainReference.mnuLogin.Text = GetLocalizedResource("frmMain_mnuLogin_Text_Login")
        End If
        g_frmMainReference.SetMainTitle()
    End Sub

    ''' <summary>
    '''  If logged in, logs out, Else logs in, showing a form login. If not successful logs, the application quits.
    ''' </summary>
    Public Sub LogInOut()
        ' A UserID of -1 means no one is logged in, so the logout steps are skipped and only the
        ' login prompt runs.
        If LoggedInUser.UserID <> -1 Then
            LoggedInUser.ClearLogin()

            If tcMainTabs.SelectedTab Is tabEdit Then tcMainTabs.SelectTab(tabMain)
            ' If the tab switch away from the edit tab did not take effect, the method ends here
            ' with the login already cleared.
            If tcMainTabs.SelectedTab Is tabEdit Then Exit Sub

            ' Open child and report windows are closed so nothing from the previous user stays
            ' open; g_frmAddEditInfo is cleared so the next shortcut builds a fresh one.
            frmManualEnterExit.Close()
            frmSettings1.Close()
            frmHandheldSetupWizard.Close()
            If g_frmSettingsReference IsNot Nothing Then g_frmSettingsReference.Close()

            If g_frmReaderStatus IsNot Nothing Then g_frmReaderStatus.Close()
            If g_frmHandheldSetupWizard IsNot Nothing Then g_frmHandheldSetupWizard.Close()
            If g_frmAddEditInfo IsNot Nothing Then
                g_frmAddEditInfo.Close()
                g_frmAddEditInfo = Nothing
            End If
            If XPressReports.modXPressReports.g_frmReportWiz IsNot Nothing Then XPressReports.modXPressReports.g_frmReportWiz.Close()
            If XPressReports.modXPressReports.g_frmCustomReports IsNot Nothing Then XPressReports.modXPressReports.g_frmCustomReports.Close()
            If XPressReports.modXPressReports.g_frmFilters IsNot Nothing Then XPressReports.modXPressReports.g_frmFilters.Close()
            If XPressReports.modXPressReports.g_frmReportFiles IsNot Nothing Then XPressReports.modXPressReports.g_frmReportFiles.Close()
            If XPressReports.modXPressReports.g_frmReportSections IsNot Nothing Then XPressReports.modXPressReports.g_frmReportSections.Close()
            If XPressReports.modXPressReports.g_frmScheduleReports IsNot Nothing Then XPressReports.modXPressReports.g_frmScheduleReports.Close()

            mnuLogin.Text = GetLocalizedResource("frmMain_mnuLogin_Text_Login")
        End If
        Me.Hide()

        ' The form is hidden during login; a zero result, meaning no login, closes the application
        ' without the exit prompt.
        If frmLogin.ShowFormLogin(AddressOf SetLoginInfoToForm) = 0 Then
            Me.m_bOverrideExitMsgBox = True
            Me.Close()
            Exit Sub
        End If

        ' After a successful login the status display is set to state 1 with a fixed message, and
        ' the form is shown again.
        DisplayServiceState(1, "Service Connected")
        Me.Show()
    End Sub

#Region "Form Events"

    ''' <summary>
    ''' The setting holds the indices of hidden columns as comma-separated text, for example "1,4".
    ''' With six columns, that hides columns 1 and 4 and shows the other four with a divider width
    ''' of 1. An empty setting instead records the grid's current hidden columns and saves them.
    ''' </summary>
    Private Sub SetActivityViewHiddenColumns()
        ' Show list of hidden columns for the setup form on left side
        Dim hiddenList As New List(Of Integer)
        ' Default state check the columns that are hidden
        For idx = 0 To dgvActHistory.Columns.Count() - 1
            ' Check if current column and add to list if it's hidden
            If Not dgvActHistory.Columns(idx).Visible Then hiddenList.Add(idx)
        Next

        Dim bList As Boolean = False

        ' Load the visible columns in the datagrid
        If My.Settings._display_hidden_activity_columns = "" Then
            Dim sColumns As String = ""
            ' Convert the list to a string
            For Each item In hiddenList
                ' For hidden columns 0 and 3 this builds "0,3," and TrimEnd leaves "0,3"; with no
                ' hidden columns an empty string is saved, so this branch runs again next time.
                sColumns += item.ToString + ","
            Next
            ' Remove the comma at the end
            sColumns = sColumns.TrimEnd(",")
            ' Save these settings
            My.Settings._display_hidden_activity_columns = sColumns
            My.Settings.Save()
        Else
            ' Load the visible columns in the datagrid
            Try
                Dim strList() As String = My.Settings._display_hidden_activity_columns.Split(",")
                Dim sList As List(Of String) = New List(Of String)(strList)
                For idx = 0 To dgvActHistory.Columns.Count - 1
                    ' Hide the column if it is in the saved list
                    If sList.Contains(idx.ToString) Then
                        dgvActHistory.Columns(idx).Visible = False
                    Else
                        dgvActHistory.Columns(idx).Visible = True
                        dgvActHistory.Columns(idx).DividerWidth = 1
                    End If
                Next
                bList = True
            Catch ex As Exception
                bList = False
            End Try
        End If

        ' If applying the saved list throws, the columns fall back to the visibility captured
        ' before any changes in hiddenList.
        If bList = False Then
            ' Default state check the columns that are hidden
            For idx As Integer = 0 To dgvActHistory.Columns.Count - 1
                ' Hide the column if it was hidden by default
                If hiddenList.Contains(idx) Then
                    dgvActHistory.Columns(idx).Visible = False
                Else
                    dgvActHistory.Columns(idx).Visible = True
                End If
            Next
        End If
    End Sub

    Private Sub mnuMenuIcons_Click(sender As Object, e As EventArgs)
        ' Clicks are ignored while the form is loading; otherwise the setting is flipped, saved at
        ' once and applied to the menu.
        If Not m_bLoadingForm Then
            My.Settings._MenuIconsVisible = Not My.Settings._MenuIconsVisible
            My.Settings.Save()

            mnuMenuIcons.Checked() = My.Settings._MenuIconsVisible
            ShowMenuItems(My.Settings._MenuIconsVisible)
        End If
    End Sub

    ''' <summary>
    ''' Turning icons off only clears the images. Turning them on restores each image and reapplies
    ''' the tab-dependent visibility of the Muster, Entry/Exit and text buttons.
    ''' </summary>
    Private Sub ShowMenuItems(bVisible As Boolean)
        If bVisible = False Then
            mnuFile.Image() = Nothing
            mnuTools.Image() = Nothing
            mnuView.Image() = Nothing
            mnuLogin.Image() = Nothing
            mnuHelp.Image() = Nothing
            mnuEntryExit.Image() = Nothing
            mnuMuster.Image() = Nothing
            mnuTextMissingUsers.Image() = Nothing
        Else
            mnuFile.Image() = My.Resources._file
            mnuTools.Image() = My.Resources._tools
            mnuView.Image() = My.Resources._view
            mnuLogin.Image() = My.Resources._login
            mnuHelp.Image() = My.Resources._help

            mnuMuster.Image() = My.Resources.Emergency_Evac_50
            mnuEntryExit.Image() = My.Resources.XPE_logo_50
            mnuTextMissingUsers.Image() = My.Resources.Message50

            ShowSituationalMenuItems()
        End If
    End Sub

    ''' <summary>
    ''' Visibility depends on the selected tab and on substrings of MainAppFunction. On the main
    ''' tab, Muster is only ever shown and Entry/Exit hidden. On the muster tab, the text button
    ''' follows EnableMusterOnSMS. Other tabs show Muster and Entry/Exit per their substrings. With
    ''' icons off, all three are hidden.
    ''' </summary>
    Private Sub ShowSituationalMenuItems()
        ' Situational menu button loading
        If My.Settings._MenuIconsVisible Then
            mnuTextMissingUsers.Visible = False
            If tcMainTabs.SelectedTab Is tabMain Then

                If g_Settings.MainAppFunction <> "" Then
                    If g_Settings.MainAppFunction.Contains("Muster") Then mnuMuster.Visible = True
                End If

                mnuEntryExit.Visible = False
            ElseIf tcMainTabs.SelectedTab Is tabMuster Then
                If g_Settings.MainAppFunction <> "" Then
                    If g_Settings.MainAppFunction.Contains("Entry / Exit") Then mnuEntryExit.Visible = True
                End If
                mnuTextMissingUsers.Visible = g_Settings.EnableMusterOnSMS
                mnuMuster.Visible = False
            Else
                If g_Settings.MainAppFunction <> "" Then
                    If g_Settings.MainAppFunction.Contains("Muster") Then mnuMuster.Visible = True
                End If
                If g_Settings.MainAppFunction <> "" Then
                    If g_Settings.MainAppFunction.Contains("Entry / Exit") Then mnuEntryExit.Visible = True
                End If
            End If
        Else
            mnuTextMissingUsers.Visible = False
            mnuMuster.Visible = False
            mnuEntryExit.Visible = False
        End If
    End Sub

#End Region

End Class
