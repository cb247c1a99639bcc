Imports XPressEntry.modLoggedInUser

''' <summary>
''' Asks for a login name and password and sets the logged-in user.
''' </summary>
Public Class frmLogin
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblUserName As Label
    Friend WithEvents txtUserName As TextBox
    Friend WithEvents lblPassword As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents lblError As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    Public Sub New()
        lblUserName = New Label With {.Text = "User name", .Location = New Point(12, 15), .AutoSize = True}
        txtUserName = New TextBox With {.Location = New Point(100, 12), .Width = 180}
        lblPassword = New Label With {.Text = "Password", .Location = New Point(12, 45), .AutoSize = True}
        txtPassword = New TextBox With {.Location = New Point(100, 42), .Width = 180, .UseSystemPasswordChar = True}
        lblError = New Label With {.Location = New Point(12, 72), .AutoSize = True, .ForeColor = Color.Red}
        btnOK = New Button With {.Text = "OK", .Location = New Point(124, 96)}
        ' Only Cancel carries a DialogResult. OK closes the dialog only when btnOK_Click sets
        ' DialogResult after a successful check.
        btnCancel = New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(205, 96)}
        Controls.AddRange(New Control() {lblUserName, txtUserName, lblPassword, txtPassword, lblError, btnOK, btnCancel})
        ' Enter runs btnOK_Click, so the login is checked before the dialog can close.
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(295, 130)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Text = "Login"
    End Sub

    ''' <summary>
    ''' Shows the login dialog. Returns the login id of the user who logged in, or 0 when the
    ''' dialog was cancelled; the callback is told whether a login happened.
    ''' </summary>
    Public Function ShowFormLogin(ByVal setLoginInfo As Action(Of Boolean)) As Integer
        ' The password and the error are cleared on each call, so showing the same form again
        ' starts with an empty password. The user name typed before is kept.
        txtPassword.Text = ""
        lblError.Text = ""
        If ShowDialog() <> DialogResult.OK Then
            ' On cancel the callback gets False and 0 is returned instead of a user id.
            setLoginInfo(False)
            Return 0
        End If
        setLoginInfo(True)
        ' LoggedInUser was set by SetLogin in btnOK_Click before the dialog closed, so this is the
        ' id of the user who just logged in.
        Return LoggedInUser.UserID
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The typed name and password go to GetXpressEntryLoginInfo, and a result of Nothing
        ' counts as a failed login.
        Dim data As LoggedInUserRoleData = modDatabaseXPE.GetXpressEntryLoginInfo(txtUserName.Text, txtPassword.Text)
        If data Is Nothing Then
            lblError.Text = "Invalid user name or password"
            ' The dialog stays open, so the user can try again.
            Return
        End If
        LoggedInUser.SetLogin(data)
        ' Setting DialogResult on a modal form closes it and makes ShowDialog return OK.
        DialogResult = DialogResult.OK
    End Sub
End Class
