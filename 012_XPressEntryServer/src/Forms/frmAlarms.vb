Imports Ralvaria.DatabaseSync.modDatabase
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The Alarms tab: the alarm activities, unacknowledged ones first.
''' </summary>
Public Class frmAlarms
    Inherits DockContent

    Friend WithEvents dgvAlarms As DataGridView
    Friend WithEvents btnRefresh As Button
    Private m_oServiceClient As Object
    Private m_oSettings As Object
    Private m_frmMain As frmMain

    Public Sub New(ByVal oServiceClient As Object, ByVal oSettings As Object, ByVal frmParent As frmMain)
        m_oServiceClient = oServiceClient
        m_oSettings = oSettings
        m_frmMain = frmParent
        dgvAlarms = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        btnRefresh = New Button With {.Text = "Refresh", .Dock = DockStyle.Top}
        Controls.AddRange(New Control() {dgvAlarms, btnRefresh})
        Text = "Alarms"
    End Sub

    ''' <summary>
    ''' A new alarm was saved: the list is read again so that it shows at the top.
    ''' </summary>
    Public Sub AddAlarmsToList(ByVal alarmData As Ralvaria.Models.AlarmActivityData)
        LoadAlarms()
    End Sub

    Private Sub LoadAlarms() Handles MyBase.Load, btnRefresh.Click
        dgvAlarms.DataSource = GetDataTableBySQL("SELECT * FROM alarm_activities WHERE deleted_at IS NULL ORDER BY acknowledged, timestamp DESC")
    End Sub
End Class
