Imports System.Data.Common
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Security.Principal
Imports Ralvaria.DatabaseSync.modDatabase

''' <summary>
''' The server window's globals (the forms it keeps open once created, the licence state) and
''' its helpers: the start-up splash screen, CSV export, grid painting, message counts.
''' </summary>
Public Module modXPressEntryServer

    Public g_frmMainReference As frmMain = Nothing
    Public g_frmAddEditInfo As frmAddEditInfo = Nothing
    Public g_frmMuster As frmMuster = Nothing
    Public g_frmAlarms As frmAlarms = Nothing
    Public g_frmEvents As frmEvents = Nothing
    Public g_frmQuestionnaire As frmQuestionnaire = Nothing
    Public g_frmHandheldSetupWizard As frmHandheldSetupWizard = Nothing
    Public g_frmSettingsReference As Form = Nothing
    Public g_frmReaderStatus As Form = Nothing

    ''' <summary>
    ''' Whether this installation is licensed, and to whom. Only RegisterLicense sets them: until a
    ''' licence passes it, the program shows its unregistered message and closes (frmMain_Load).
    ''' </summary>
    Public g_bLicenseValid As Boolean = False
    Public g_sLicenseCompany As String = ""

    ''' <summary>
    ''' The licence check of a key entered in the About box. The maker's key validation is not part
    ''' of this code base, so it stands in refusing every key: the program stays unlicensed.
    ''' </summary>
    Public Function RegisterLicense(ByVal sCompany As String, ByVal sKey As String, ByRef sError As String) As Boolean
        g_bLicenseValid = False
        g_sLicenseCompany = ""
        sError = "The licence key is not valid."
        Return False
    End Function

    ''' <summary>
    ''' The folder of the global INI, which holds the database location (ConnectionString,
    ''' ConnectionType), and of the database that the first run creates.
    ''' </summary>
    Public g_sGlobalINIFolder As String = Ralvaria.Utilities.modGeneral.GetAndCreateAppDataPath(False)

    ''' <summary>
    ''' Sets g_sConn and g_iConnType from the global INI; False when it gives no location, with sErr
    ''' set when it could not be read.
    ''' </summary>
    Public Function TryLoadDatabaseLocationFromGlobalINI(ByRef sErr As String) As Boolean
        sErr = ""
        Dim ht As Hashtable = XPressEntryDatabaseTool.modGlobaXPElINI.LoadGlobalINIValuesIntoHT(sErr, g_sGlobalINIFolder)
        If sErr <> "" OrElse ht Is Nothing OrElse Not ht.ContainsKey("ConnectionString") OrElse Not ht.ContainsKey("ConnectionType") Then Return False
        Dim sConn As String = Convert.ToString(ht("ConnectionString"))
        If sConn = "" Then Return False
        g_sConn = sConn
        g_iConnType = CType(CInt(ht("ConnectionType")), DB_TYPES)
        Return True
    End Function

    ''' <summary>
    ''' The database tool's job at start-up: with no location in the global INI and
    ''' bCreateIfMissing, a SQLite database xpress_entry_sample.db3 in g_sGlobalINIFolder, saved to
    ''' the INI; with bMigrate, its tables made or migrated to the current version
    ''' (CreateDatabaseTables), the name of a SQL Server database checked when bCheckDBName.
    ''' False, after a message, when it fails.
    ''' </summary>
    Public Function LaunchDatabaseTool(ByVal bCreateIfMissing As Boolean, ByVal bMigrate As Boolean, ByVal bCheckDBName As Boolean) As Boolean
        Dim sErr As String = ""
        If Not TryLoadDatabaseLocationFromGlobalINI(sErr) Then
            If Not bCreateIfMissing Then Return False
            Directory.CreateDirectory(g_sGlobalINIFolder)
            g_sConn = "Data Source=" & g_sGlobalINIFolder & "xpress_entry_sample.db3;"
            g_iConnType = DB_TYPES.SQLITE
            Dim ht As New Hashtable From {{"ConnectionString", g_sConn}, {"ConnectionType", CInt(g_iConnType)}}
            sErr = ""
            If Not XPressEntryDatabaseTool.modGlobaXPElINI.SaveGlobalINIValuesFromHT(sErr, g_sGlobalINIFolder, ht) Then
                MsgBox(sErr, MsgBoxStyle.Critical)
                Return False
            End If
        End If
        If bMigrate Then
            g_Settings = Nothing
            sErr = ""
            If Not XPressEntryDatabaseTool.modDatabaseXPE.CreateDatabaseTables(sErr, AddressOf UpdateSplashStatus, bCheckDBName AndAlso g_iConnType <> DB_TYPES.SQLITE) Then
                MsgBox(sErr, MsgBoxStyle.Critical)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>The service side that saves activities in this process (GetServiceHost).</summary>
    Public g_XPEServiceHost As XPressEntryServicesHost.cXPEServiceHost = Nothing

    ''' <summary>The user-defined fields, read at start-up.</summary>
    Public g_UDFs As List(Of Ralvaria.Models.UDFData) = Nothing

    ''' <summary>The service host of this process, made on the program's database on first use.</summary>
    Public Function GetServiceHost() As XPressEntryServicesHost.cXPEServiceHost
        If g_XPEServiceHost Is Nothing Then g_XPEServiceHost = New XPressEntryServicesHost.cXPEServiceHost(g_sConn, g_iConnType)
        Return g_XPEServiceHost
    End Function

    ''' <summary>
    ''' Shows or hides the splash screen; hidden while a dialog of the start-up needs the screen.
    ''' </summary>
    Public Sub MakeSplashVisible(ByVal bVisible As Boolean)
        If bVisible Then
            frmSplashScreen.Show()
            frmSplashScreen.Refresh()
        Else
            frmSplashScreen.Hide()
        End If
    End Sub

    Public Sub UpdateSplashStatus(ByVal sStatus As String)
        frmSplashScreen.UpdateSplashStatus(sStatus)
    End Sub

    ''' <summary>
    ''' Shows a progress text of a long step (e.g. the thumbnail conversion) on ctl.
    ''' </summary>
    Public Sub UpdateUI(ByVal ctl As Control, ByVal sUpdateStatus As String)
        ctl.Text = sUpdateStatus
        ctl.Refresh()
    End Sub

    ''' <summary>
    ''' Writes the visible columns of dgv to sFileName as CSV: a header line of the column titles,
    ''' then one line a row; every value is quoted, with inner quotes doubled.
    ''' </summary>
    Public Sub ExportGridDataToCSV(ByVal sFileName As String, ByVal dgv As DataGridView)
        Dim lstColumns As List(Of DataGridViewColumn) = dgv.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        Using sw As New StreamWriter(sFileName, False)
            sw.WriteLine(String.Join(",", lstColumns.Select(Function(c) CsvValue(c.HeaderText))))
            For Each row As DataGridViewRow In dgv.Rows
                If row.IsNewRow Then Continue For
                sw.WriteLine(String.Join(",", lstColumns.Select(Function(c) CsvValue(row.Cells(c.Index).FormattedValue))))
            Next
        End Using
    End Sub

    Private Function CsvValue(ByVal oValue As Object) As String
        Return """" & Convert.ToString(oValue).Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Holds back the grid's layout while it is refilled; ResumePaint lays it out and draws it again.
    ''' </summary>
    <Extension()>
    Public Sub SuspendPaint(ByVal dgv As DataGridView)
        dgv.SuspendLayout()
    End Sub

    <Extension()>
    Public Sub ResumePaint(ByVal dgv As DataGridView)
        dgv.ResumeLayout()
        dgv.Refresh()
    End Sub

    ''' <summary>The name of a handheld control message type: RESTART_HH gives "RESTART HH".</summary>
    Public Function ConvertMessageTypeToString(ByVal eType As [Enum]) As String
        Return eType.ToString().Replace("_", " ")
    End Function

    ''' <summary>
    ''' The number of unacknowledged messages; sWhereClause, a condition of the Messages tab's
    ''' filter on the alias m, narrows them further.
    ''' </summary>
    Public Function GetNewMsgsCount(ByVal sWhereClause As String) As Integer
        Dim sSQL As String = "SELECT COUNT(m.id) FROM messages m WHERE m.acknowledged = 0 AND m.deleted_at IS NULL"
        If sWhereClause <> "" Then sSQL &= " AND" & sWhereClause
        Return Ralvaria.Utilities.modGeneral.NullToInteger(ExecuteScalarQuery(sSQL), 0)
    End Function

    ''' <summary>Fills dt with the rows of sQuery; False, with sError set, when the query fails.</summary>
    Public Function DBQueryToDataTable(ByVal sQuery As String, ByRef dt As DataTable, ByVal sConn As String, Optional ByVal conn As DbConnection = Nothing, Optional ByRef sError As String = "") As Boolean
        Dim bOpened As Boolean = conn Is Nothing
        If bOpened Then
            conn = NewDBConnection(sConn)
            conn.Open()
        End If
        Try
            Dim dtResult As DataTable = GetDataTableBySQL(sQuery, conn, Nothing, sError)
            If dtResult Is Nothing Then Return False
            dt = dtResult
            Return True
        Finally
            If bOpened Then conn.Close()
        End Try
    End Function

    ''' <summary>Whether the database of sConn can be opened; sErr tells why not.</summary>
    Public Function TryDBConnection(ByVal sConn As String, ByRef sErr As String, ByVal iConnType As DB_TYPES) As Boolean
        Return New Ralvaria.Utilities.cDb(sConn, Ralvaria.Utilities.cDb.GetDbConnNameType(iConnType)).TestConnection(sErr)
    End Function

    Public Sub SetFocusToTextBox(ByVal txt As TextBox)
        txt.Focus()
        txt.SelectAll()
    End Sub

    Public Function RunningAsAdmin() As Boolean
        Return New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>Gives every button among the controls, at any depth, a highlight while the mouse is over it.</summary>
    Public Sub AddHighlightHandlers(ByVal controls As Control.ControlCollection)
        For Each ctl As Control In controls
            If TypeOf ctl Is Button Then
                AddHandler ctl.MouseEnter, Sub(s As Object, e As EventArgs) CType(s, Button).BackColor = SystemColors.Highlight
                AddHandler ctl.MouseLeave, Sub(s As Object, e As EventArgs) CType(s, Button).UseVisualStyleBackColor = True
            End If
            AddHighlightHandlers(ctl.Controls)
        Next
    End Sub

End Module

''' <summary>
''' A grid's first displayed row and selected rows, kept while the grid is refilled.
''' </summary>
Public Class ScrollingInfo
    Public FirstDisplayedScrollingIndex As Integer
    Public SelectedRows As New List(Of Integer)

    Public Sub New(ByVal iFirstDisplayedScrollingIndex As Integer, ByVal rows As DataGridViewSelectedRowCollection)
        FirstDisplayedScrollingIndex = iFirstDisplayedScrollingIndex
        For Each row As DataGridViewRow In rows
            SelectedRows.Add(row.Index)
        Next
    End Sub
End Class
