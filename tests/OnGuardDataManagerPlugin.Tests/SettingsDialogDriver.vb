Imports System.Reflection
Imports System.Windows.Forms
Imports DataManagerBase
Imports DataManagerBase.modDataManagerEnums
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities

''' <summary>
''' Works a data manager's modal settings dialog as a user would: one timer answers each open message
''' box with Yes and keeps its text, another runs the steps on the dialog one a tick. A step that
''' opens a message box waits in it while the first timer answers it.
''' </summary>
Public Class SettingsDialogDriver
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Failure As Exception
    Private ReadOnly m_steps As New Queue(Of Action(Of Form))
    Private ReadOnly m_tmrBoxes As New Timer With {.Interval = 100}
    Private ReadOnly m_tmrSteps As New Timer With {.Interval = 150}
    Private m_bInStep As Boolean

    Public Sub New(steps As Action(Of Form)())
        For Each s In steps
            m_steps.Enqueue(s)
        Next
        AddHandler m_tmrBoxes.Tick, AddressOf AnswerBox
        AddHandler m_tmrSteps.Tick, AddressOf RunStep
        m_tmrBoxes.Start()
        m_tmrSteps.Start()
    End Sub

    Private Sub AnswerBox(sender As Object, e As EventArgs)
        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name.Contains("MessageBox"))
        If box Is Nothing Then Return
        Dim fiText = box.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).FirstOrDefault(Function(fi) fi.FieldType Is GetType(String) AndAlso fi.Name.Contains("text"))
        Messages.Add(If(fiText Is Nothing, box.Text, CStr(fiText.GetValue(box))))
        box.DialogResult = DialogResult.Yes
    End Sub

    Private Sub RunStep(sender As Object, e As EventArgs)
        Dim lstForms = Application.OpenForms.Cast(Of Form)().ToList()
        Dim dlg = lstForms.LastOrDefault(Function(f) f.Modal)
        If m_bInStep OrElse dlg Is Nothing OrElse lstForms.Any(Function(f) f.GetType().Name.Contains("MessageBox")) Then Return
        If m_steps.Count = 0 Then
            dlg.DialogResult = DialogResult.Cancel
            Return
        End If
        m_bInStep = True
        Try
            m_steps.Dequeue()(dlg)
        Catch ex As Exception
            Failure = If(ex.InnerException, ex)
            m_steps.Clear()
        Finally
            m_bInStep = False
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmrBoxes.Dispose()
        m_tmrSteps.Dispose()
    End Sub
End Class

''' <summary>What the plug-in tests share: the local database, the plug-in loaded as the server loads it, and the dialog's controls.</summary>
Public Module PluginTestHelpers

    ''' <summary>A new SQLite XPressEntry database made by the database tool (017).</summary>
    Public Function NewDatabase() As cDb
        g_sConn = "Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), "xpe_" & Guid.NewGuid().ToString("N") & ".db3")
        g_iConnType = DB_TYPES.SQLITE
        Dim args As Object() = {"", Nothing, False}
        Dim bOK = CBool(GetType(XPressEntryDatabaseTool.modGlobaXPElINI).Assembly.GetType("XPressEntryDatabaseTool.modDatabaseXPE").GetMethod("CreateDatabaseTables").Invoke(Nothing, args))
        Xunit.Assert.True(bOK, CStr(args(0)))
        Return New cDb(g_sConn, cDb.GetDbConnNameType(DB_TYPES.SQLITE))
    End Function

    ''' <summary>The plug-in of eType from the DataManagers folder, made and set up as the server's data-manager host does.</summary>
    Public Function LoadPlugin(eType As DATAMANAGER_TYPE, ht As Hashtable, db As cDb) As cBaseDataManager
        Dim dm = CType(Activator.CreateInstance(XPressEntryServicesHost.modDataManagerHost.LoadDataManagerPlugins()(eType)), cBaseDataManager)
        dm.SetSettings(ht, db)
        Return dm
    End Function

    ''' <summary>Opens the plug-in's settings dialog (ShowSettingsForm) and works it with the steps.</summary>
    Public Function ShowSettings(dm As cBaseDataManager, ByRef lstMessages As List(Of String), ParamArray steps As Action(Of Form)()) As DialogResult
        Using drv As New SettingsDialogDriver(steps)
            Dim rc = dm.ShowSettingsForm()
            lstMessages = drv.Messages
            If drv.Failure IsNot Nothing Then Throw New Exception("Step failed: " & drv.Failure.ToString())
            Return rc
        End Using
    End Function

    Public Function Ctl(Of T As Control)(frm As Form, sName As String) As T
        Return CType(frm.Controls.Find(sName, True).Single(), T)
    End Function

    ''' <summary>Clicks a control through its Click event, as the form's own wiring hands it on.</summary>
    Public Sub Click(frm As Form, sName As String)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctl(Of Control)(frm, sName), {EventArgs.Empty})
    End Sub

    ''' <summary>A request to a stand-in; the reply's text.</summary>
    Public Function Api(sUrl As String, sMethod As String, Optional sBody As String = Nothing, Optional sHeader As String = Nothing, Optional sValue As String = Nothing) As String
        Using wc As New Net.WebClient()
            If sHeader IsNot Nothing Then wc.Headers(sHeader) = sValue
            wc.Headers(Net.HttpRequestHeader.ContentType) = "application/json"
            Return If(sMethod = "GET", wc.DownloadString(sUrl), wc.UploadString(sUrl, sMethod, If(sBody, "")))
        End Using
    End Function

End Module
