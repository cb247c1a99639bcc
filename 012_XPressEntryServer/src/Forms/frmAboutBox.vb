''' <summary>
''' The About box: the product, its version and whether it is licensed; a licence is entered here.
''' </summary>
Public Class frmAboutBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblProduct As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents lblLicense As Label
    Friend WithEvents txtCompany As TextBox
    Friend WithEvents txtLicenseKey As TextBox
    Friend WithEvents btnRegister As Button
    Friend WithEvents btnOK As Button

    ''' <summary>
    ''' The layout is built in code with fixed pixel positions inside the 320 by 176 client area.
    ''' The two buttons share the row at y 140, with Register placed to the left of OK.
    ''' </summary>
    Public Sub New()
        lblProduct = New Label With {.Location = New Point(12, 12), .AutoSize = True}
        lblVersion = New Label With {.Location = New Point(12, 36), .AutoSize = True}
        lblLicense = New Label With {.Location = New Point(12, 60), .AutoSize = True}
        txtCompany = New TextBox With {.Location = New Point(12, 84), .Width = 296}
        txtLicenseKey = New TextBox With {.Location = New Point(12, 112), .Width = 296}
        btnRegister = New Button With {.Text = "Register", .Location = New Point(151, 140)}
        btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(232, 140)}
        Controls.AddRange(New Control() {lblProduct, lblVersion, lblLicense, txtCompany, txtLicenseKey, btnRegister, btnOK})
        ' Pressing Enter clicks btnOK, and its DialogResult of OK ends a modal ShowDialog with
        ' that result. btnOK_Click also calls Close for the case where the form is shown
        ' modelessly.
        AcceptButton = btnOK
        ClientSize = New Size(320, 176)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Text = "About"
    End Sub

    Private Sub frmAboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblProduct.Text = Application.ProductName
        lblVersion.Text = "Version " & Application.ProductVersion
        ShowLicense()
    End Sub

    ''' <summary>
    ''' Reads the global licence flag and company name. It is called on load and again after every
    ''' Register attempt, so the label shows the state left by RegisterLicense.
    ''' </summary>
    Private Sub ShowLicense()
        lblLicense.Text = If(g_bLicenseValid, "Licensed to " & g_sLicenseCompany, "Unregistered")
    End Sub

    Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
        Dim sError As String = ""
        ' sError is passed to hold the message that is shown when RegisterLicense returns False.
        ' ShowLicense runs afterwards whether registration succeeded or failed.
        If Not RegisterLicense(txtCompany.Text, txtLicenseKey.Text, sError) Then MsgBox(sError, MsgBoxStyle.Exclamation)
        ShowLicense()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub
End Class
