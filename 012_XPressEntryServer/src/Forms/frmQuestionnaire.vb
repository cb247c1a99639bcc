Imports Ralvaria.DatabaseSync.modDatabase
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The Questionnaire tab: the answers given to the activity form fields, newest first.
''' </summary>
Public Class frmQuestionnaire
    Inherits DockContent

    Friend WithEvents dgvResponses As DataGridView
    Friend WithEvents btnRefresh As Button
    Private m_oServiceClient As Object
    Private m_oSettings As Object

    Public Sub New(ByVal oServiceClient As Object, ByVal oSettings As Object)
        m_oServiceClient = oServiceClient
        m_oSettings = oSettings
        dgvResponses = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        btnRefresh = New Button With {.Text = "Refresh", .Dock = DockStyle.Top}
        Controls.AddRange(New Control() {dgvResponses, btnRefresh})
        Text = "Questionnaire"
    End Sub

    Private Sub LoadResponses() Handles MyBase.Load, btnRefresh.Click
        ' This runs on Load and on Refresh. The LEFT JOIN keeps responses whose form field is not
        ' found, and their question is then empty. Only the responses' own deleted_at is filtered.
        dgvResponses.DataSource = GetDataTableBySQL("SELECT ffr.created_at, ffr.user_id, aff.name AS question, ffr.value, ffr.was_valid FROM form_field_responses ffr " &
                                                    "LEFT JOIN activity_form_fields aff ON aff.id = ffr.activity_form_field_id WHERE ffr.deleted_at IS NULL ORDER BY ffr.created_at DESC")
    End Sub
End Class
