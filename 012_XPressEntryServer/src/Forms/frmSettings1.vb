Imports XPressEntryServicesHost.modXpressEntry

''' <summary>
''' Shows the program settings (g_Settings) for editing.
''' </summary>
Public Class frmSettings1
    Inherits System.Windows.Forms.Form

    Friend WithEvents pgSettings As PropertyGrid
    Friend WithEvents btnClose As Button

    Public Sub New()
        pgSettings = New PropertyGrid With {.Dock = DockStyle.Fill}
        btnClose = New Button With {.Text = "Close", .Dock = DockStyle.Bottom}
        Controls.AddRange(New Control() {pgSettings, btnClose})
        ClientSize = New Size(480, 600)
        Text = "Settings"
    End Sub

    Private Sub frmSettings1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The PropertyGrid shows g_Settings' properties and writes each edit straight into that
        ' object.
        pgSettings.SelectedObject = g_Settings
    End Sub

    Private Sub pgSettings_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles pgSettings.PropertyValueChanged
        ' Each change is saved at once, by the name of the property that changed, so there is no
        ' separate save step.
        g_Settings.SaveSetting(e.ChangedItem.PropertyDescriptor.Name)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closing undoes nothing, because every change has already been saved.
        Close()
    End Sub
End Class
