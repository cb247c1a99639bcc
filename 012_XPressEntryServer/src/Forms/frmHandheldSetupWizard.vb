''' <summary>
''' Tells how a new handheld connects to this server: the address that the handheld is given.
''' </summary>
Public Class frmHandheldSetupWizard
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblInstructions As Label
    Friend WithEvents txtServerAddress As TextBox
    Friend WithEvents btnClose As Button

    Public Sub New()
        lblInstructions = New Label With {.Location = New Point(12, 12), .Size = New Size(360, 40),
                                          .Text = "Enter this server's address in the handheld's server settings, then synchronize the handheld."}
        ' The box is read-only, so the address can be selected and copied but not changed.
        txtServerAddress = New TextBox With {.Location = New Point(12, 56), .Width = 360, .ReadOnly = True}
        btnClose = New Button With {.Text = "Close", .Location = New Point(297, 88)}
        Controls.AddRange(New Control() {lblInstructions, txtServerAddress, btnClose})
        ClientSize = New Size(384, 122)
        ' The dialog has a fixed border because every control is placed at absolute positions.
        FormBorderStyle = FormBorderStyle.FixedDialog
        Text = "Add Handheld"
    End Sub

    Private Sub frmHandheldSetupWizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The address shown is the machine name of the computer running this window. It is filled
        ' in on each Load, not when the form is built.
        txtServerAddress.Text = Environment.MachineName
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
