''' <summary>
''' The About box: the product, its version and whether it is licensed.
''' </summary>
Public Class frmAboutBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblProduct As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents lblLicense As Label
    Friend WithEvents btnOK As Button

    Public Sub New()
        lblProduct = New Label With {.Location = New Point(12, 12), .AutoSize = True}
        lblVersion = New Label With {.Location = New Point(12, 36), .AutoSize = True}
        lblLicense = New Label With {.Location = New Point(12, 60), .AutoSize = True}
        btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(232, 84)}
        Controls.AddRange(New Control() {lblProduct, lblVersion, lblLicense, btnOK})
        AcceptButton = btnOK
        ClientSize = New Size(320, 120)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Text = "About"
    End Sub

    Private Sub frmAboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblProduct.Text = Application.ProductName
        lblVersion.Text = "Version " & Application.ProductVersion
        lblLicense.Text = If(g_bLicenseValid, "Licensed to " & g_sLicenseCompany, "Unregistered")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub
End Class
