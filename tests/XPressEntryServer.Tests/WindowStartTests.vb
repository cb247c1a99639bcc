Imports System.Reflection
Imports System.Windows.Forms
Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntry.modLoggedInUser
Imports XPressEntryServer
Imports XPressEntryServicesHost.modXpressEntry
Imports Xunit

''' <summary>The window's start-up behind the licence check (RefreshFormAfterSetDBLocation), on a new database.</summary>
Public Class WindowStartTests

    Friend Shared Function Member(Of T)(frm As Form, sName As String) As T
        ' Controls are read as non-public instance properties by name. A wrong name gives no
        ' PropertyInfo and so a NullReferenceException, not a clear failure.
        Return CType(frm.GetType().GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), T)
    End Function

    Friend Shared Function Run(frm As Form, sName As String, ParamArray args As Object()) As Object
        ' Invokes a non-public handler with the given arguments; an exception it throws arrives
        ' wrapped in a TargetInvocationException.
        Return frm.GetType().GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, args)
    End Function

    ''' <summary>
    ''' Logs in on the login dialog, when it opens, with the admin login that the database tool
    ''' seeds; other dialogs are closed with OK and their titles kept.
    ''' </summary>
    Friend Class LoginAnswerer
        Implements IDisposable
        Public Shown As Boolean
        Public ReadOnly OtherDialogs As New List(Of String)
        ''' <summary>
        ''' A Windows Forms timer ticks on the UI thread through the message loop, so it also fires
        ''' inside a modal dialog's loop, which is how it reaches dialogs opened while Start is
        ''' still running.
        ''' </summary>
        Private ReadOnly m_tmr As New Timer With {.Interval = 100}

        Public Sub New()
            AddHandler m_tmr.Tick, Sub()
                                       ' ToList copies the forms first, because clicking OK can
                                       ' close a form and change OpenForms during the loop.
                                       For Each frm In Application.OpenForms.OfType(Of frmLogin)().Where(Function(f) f.Visible).ToList()
                                           Shown = True
                                           Member(Of TextBox)(frm, "txtUserName").Text = "admin"
                                           Member(Of TextBox)(frm, "txtPassword").Text = "DEFAULT_ADMIN_PASSWORD"
                                           Member(Of Button)(frm, "btnOK").PerformClick()
                                       Next
                                       For Each frm In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso TypeOf f IsNot frmLogin).ToList()
                                           OtherDialogs.Add(frm.Text)
                                           ' Setting DialogResult ends the dialog's ShowDialog;
                                           ' the titles are kept so tests can assert that no other
                                           ' dialog opened.
                                           frm.DialogResult = DialogResult.OK
                                       Next
                                   End Sub
            m_tmr.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The timer goes first so it cannot answer anything later, then the login is cleared
            ' so the next test starts logged out.
            m_tmr.Dispose()
            LoggedInUser.ClearLogin()
        End Sub
    End Class

    ''' <summary>The start-up after the licence check, the window its main window (frmMain_Load sets it before the check).</summary>
    Friend Shared Function Start(frm As frmMain) As Boolean
        ' The main window reference is set only for this call and reset in Finally even when the
        ' start throws, so no later code finds a disposed window.
        g_frmMainReference = frm
        Try
            Return frm.RefreshFormAfterSetDBLocation(False)
        Finally
            g_frmMainReference = Nothing
        End Try
    End Function

    ''' <summary>Shows the window as it shows itself after its start (frmMain_Load, the start before the licence check, taken off).</summary>
    Friend Shared Sub ShowAfterStart(frm As frmMain)
        ' CreateDelegate builds a delegate equal to the one attached to Load, and RemoveHandler
        ' removes by equality, so Show does not run frmMain_Load's start a second time.
        RemoveHandler frm.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), frm, "frmMain_Load"), EventHandler)
        frm.Show()
    End Sub

    <Fact>
    Public Sub StartWithAdminLogins_WithoutAWindowsSIDGoesOnToTheLoginDialog()
        TreeTests.NewDatabase()
        ' Method 2 makes the window only connect to services on localhost, and none run there.
        ServicesTests.SetSynchronizer(2)
        Using login As New LoginAnswerer(), frm As New frmMain()
            Assert.True(Start(frm))
            Assert.True(login.Shown)
            Assert.True(LoggedInUser.IsAdmin())
        End Using
    End Sub

    <Fact>
    Public Sub RecentActivityRefresh_AfterTheStartKeepsTheSavedNumberOfRecords()
        TreeTests.NewDatabase()
        ServicesTests.SetSynchronizer(2)
        ActivityTests.NewActivity("Recent", "1234")
        ' The saved number is set before the start, and the refresh must leave it at 200.
        ServicesTests.Settings()("_recent_activity_max_records") = 200
        Using login As New LoginAnswerer(), frm As New frmMain()
            Assert.True(Start(frm))
            Run(frm, "btnExitEntryActivityRefresh_Click", frm, EventArgs.Empty)
            Assert.Equal(200, ServicesTests.Settings()("_recent_activity_max_records"))
            Assert.Equal("Recent, Ann", Member(Of DataGridView)(frm, "dgvRecentAct").Rows(0).Cells(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub StartWithTheAlarmsTab_ServicesOutOfReachShowsTheServiceErrorAndGoesOn()
        TreeTests.NewDatabase()
        ServicesTests.SetSynchronizer(2)
        g_Settings.MainAppFunction = "Entry / Exit,Alarms"
        Using login As New LoginAnswerer(), frm As New frmMain()
            Assert.True(Start(frm))
            ' With the services out of reach the error shows in the status strip and no dialog
            ' opens.
            Assert.Empty(login.OtherDialogs)
            Assert.Equal("Service Error", Member(Of ToolStripItem)(frm, "tsServiceStatus").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindow_RecordsWhenTheServerStopped()
        TreeTests.NewDatabase()
        ServicesTests.SetSynchronizer(2)
        Using login As New LoginAnswerer(), frm As New frmMain()
            Assert.True(Start(frm))
            ShowAfterStart(frm)
            frm.Close()
        End Using
        ' Closing leaves exactly one server_activities row with checked_in_at filled.
        Assert.Equal(1L, CLng(ExecuteScalarQuery("SELECT COUNT(id) FROM server_activities WHERE checked_in_at IS NOT NULL")))
    End Sub

End Class
