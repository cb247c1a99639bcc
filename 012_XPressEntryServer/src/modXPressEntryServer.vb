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
    ''' Whether this installation is licensed, and to whom. Nothing sets them yet: the program starts
    ''' unlicensed, shows its unregistered message and closes (frmMain_Load).
    ''' </summary>
    Public g_bLicenseValid As Boolean = False
    Public g_sLicenseCompany As String = ""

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
