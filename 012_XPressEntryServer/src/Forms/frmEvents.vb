Imports Ralvaria.DatabaseSync.modDatabase
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The Events tab: the event activities saved by the handhelds, newest first.
''' </summary>
Public Class frmEvents
    Inherits DockContent

    Friend WithEvents dgvEvents As DataGridView
    Friend WithEvents btnRefresh As Button
    Private m_oServiceClient As Object
    Private m_oSettings As Object

    Public Sub New(ByVal oServiceClient As Object, ByVal oSettings As Object)
        m_oServiceClient = oServiceClient
        m_oSettings = oSettings
        dgvEvents = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        btnRefresh = New Button With {.Text = "Refresh", .Dock = DockStyle.Top}
        Controls.AddRange(New Control() {dgvEvents, btnRefresh})
        Text = "Events"
    End Sub

    ''' <summary>
    ''' This runs on Load and on every Refresh click. Each time the whole table is read again and
    ''' bound as a new DataSource, and rows with deleted_at set are left out.
    ''' </summary>
    Private Sub LoadEvents() Handles MyBase.Load, btnRefresh.Click
        dgvEvents.DataSource = GetDataTableBySQL("SELECT * FROM event_activities WHERE deleted_at IS NULL ORDER BY timestamp DESC")
    End Sub
End Class
