Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The Muster tab: the muster activity of the last day, loaded by the main window's
''' LoadMusterDataGrid.
''' </summary>
Public Class frmMuster
    Inherits DockContent

    Friend WithEvents dgvMuster As DataGridView
    Friend WithEvents btnRefresh As Button
    Private m_oServiceClient As Object
    Private m_oSettings As Object
    Private m_iServerReaderId As Integer
    ''' <summary>
    ''' Loading is delegated to the main window's LoadMusterDataGrid, which needs this reference.
    ''' </summary>
    Private m_frmMain As frmMain
    Private m_oUDFs As Object
    Private m_appSettings As System.Configuration.ApplicationSettingsBase

    Public Sub New(ByVal oServiceClient As Object, ByVal oSettings As Object, ByVal iServerReaderId As Integer, ByVal sError As String,
                   ByVal frmParent As frmMain, ByVal oUDFs As Object, ByVal appSettings As System.Configuration.ApplicationSettingsBase)
        m_oServiceClient = oServiceClient
        m_oSettings = oSettings
        m_iServerReaderId = iServerReaderId
        m_frmMain = frmParent
        m_oUDFs = oUDFs
        m_appSettings = appSettings
        ' The columns are built here in this order: user, badge, image, time stamp and reader.
        ' LoadMusterDataGrid receives the grid with these columns.
        dgvMuster = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False}
        dgvMuster.Columns.Add("colUser", "User")
        dgvMuster.Columns.Add("colBadge", "Badge")
        dgvMuster.Columns.Add(New DataGridViewImageColumn With {.Name = "colImage"})
        dgvMuster.Columns.Add("colTimestamp", "Time Stamp")
        dgvMuster.Columns.Add("colReader", "Reader")
        btnRefresh = New Button With {.Text = "Refresh", .Dock = DockStyle.Top}
        Controls.AddRange(New Control() {dgvMuster, btnRefresh})
        Text = "Muster"
    End Sub

    Private Sub LoadMuster() Handles MyBase.Load, btnRefresh.Click
        ' The window starts one day before local now, worked out anew on each call. For example,
        ' at 10:00 it covers from 10:00 the previous day.
        m_frmMain.LoadMusterDataGrid(dgvMuster, DateTime.Now.AddDays(-1))
    End Sub

    Public Sub HandleServerActivity(ByVal lstInfo As List(Of Ralvaria.Models.ActivityData))
        ' The whole grid is reloaded on each notification; the activities passed in are not added
        ' one by one.
        LoadMuster()
    End Sub

    Public Sub UserZoneChangedHandler(ByVal lst As List(Of Ralvaria.Models.UserLastZoneData))
        ' A zone change also reloads the whole grid, the same way as a new activity.
        LoadMuster()
    End Sub
End Class
