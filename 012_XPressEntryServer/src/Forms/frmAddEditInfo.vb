Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities.modGeneral
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The Add/Edit tab: finds users by name or badge number, adds or edits a user with one badge,
''' and gives a new login with a role to a user.
''' </summary>
Public Class frmAddEditInfo
    Inherits DockContent

    ''' <summary>Raised when the form closes, so the main window can clear the error it shows.</summary>
    Public Event CloseError As EventHandler

    Friend WithEvents txtFilter As TextBox
    Friend WithEvents lstRecords As ListBox
    Friend WithEvents txtFirstName As TextBox
    Friend WithEvents txtLastName As TextBox
    Friend WithEvents txtBadgeNo As TextBox
    Friend WithEvents txtUserName As TextBox
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents cboRole As ComboBox
    Friend WithEvents btnAddNew As Button
    Friend WithEvents btnSave As Button

    Private m_oServiceClient As Object
    Private m_oSettings As Object
    Private m_iServerReaderId As Integer
    Private m_frmMain As frmMain
    Private m_oUDFs As Object
    Private m_appSettings As System.Configuration.ApplicationSettingsBase
    ''' <summary>
    ''' -1 marks a user not yet saved, so SaveUser inserts rather than updates. LoadUser sets this
    ''' to the chosen id, btnAddNew resets it to -1, and the users insert in SaveUser must leave the
    ''' new id here.
    ''' </summary>
    Private m_iUserID As Integer = -1

    Public Sub New(ByVal oServiceClient As Object, ByVal oSettings As Object, ByVal iServerReaderId As Integer, ByVal sError As String,
                   ByVal frmParent As frmMain, ByVal oUDFs As Object, ByVal appSettings As System.Configuration.ApplicationSettingsBase)
        m_oServiceClient = oServiceClient
        m_oSettings = oSettings
        m_iServerReaderId = iServerReaderId
        m_frmMain = frmParent
        m_oUDFs = oUDFs
        m_appSettings = appSettings
        txtFilter = New TextBox With {.Dock = DockStyle.Top}
        ' DisplayMember and ValueMember match the name and id columns that FilterRecordsList
        ' selects, so SelectedValue is the user id.
        lstRecords = New ListBox With {.Dock = DockStyle.Left, .Width = 240, .DisplayMember = "name", .ValueMember = "id"}
        Dim pnlFields As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
        txtFirstName = New TextBox With {.Width = 240}
        txtLastName = New TextBox With {.Width = 240}
        txtBadgeNo = New TextBox With {.Width = 240}
        txtUserName = New TextBox With {.Width = 240}
        txtPassword = New TextBox With {.Width = 240, .UseSystemPasswordChar = True}
        ' Bound in Load to the roles query, so SelectedValue is the role id that SaveUser stores
        ' on a new login.
        cboRole = New ComboBox With {.Width = 240, .DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "name", .ValueMember = "id"}
        btnAddNew = New Button With {.Text = "Add New"}
        btnSave = New Button With {.Text = "Save"}
        pnlFields.Controls.AddRange(New Control() {New Label With {.Text = "First name", .AutoSize = True}, txtFirstName,
                                                   New Label With {.Text = "Last name", .AutoSize = True}, txtLastName,
                                                   New Label With {.Text = "Badge number", .AutoSize = True}, txtBadgeNo,
                                                   New Label With {.Text = "Login name", .AutoSize = True}, txtUserName,
                                                   New Label With {.Text = "Password", .AutoSize = True}, txtPassword,
                                                   New Label With {.Text = "Role", .AutoSize = True}, cboRole, btnAddNew, btnSave})
        ' Docking is laid out from the last control in the collection to the first. txtFilter
        ' takes the top strip, lstRecords takes the left side below it, and pnlFields fills what
        ' remains.
        Controls.AddRange(New Control() {pnlFields, lstRecords, txtFilter})
        Text = "Add / Edit"
    End Sub

    Private Sub frmAddEditInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Roles are loaded before the list, and is_admin is kept in the table so that
        ' SetRoleToAdmin can find an administrator row.
        cboRole.DataSource = GetDataTableBySQL("SELECT id, name, is_admin FROM roles ORDER BY name")
        FilterRecordsList("", False)
    End Sub

    Private Sub frmAddEditInfo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent CloseError(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Setting the text raises txtFilter_TextChanged, which refilters the list without opening a
    ''' record.
    ''' </summary>
    Public Sub SetFilterText(ByVal sText As String)
        txtFilter.Text = sText
    End Sub

    ''' <summary>
    ''' Lists the users whose name or badge number contains sText; with bSelectFirst the first
    ''' one found is opened for editing.
    ''' </summary>
    Public Sub FilterRecordsList(ByVal sText As String, ByVal bSelectFirst As Boolean)
        ' The text is wrapped in % for a contains match. For example, "12" becomes "%12%", which
        ' matches badge "A1234" or last name "X12".
        Dim lstParams As New List(Of DbParameter) From {NewDbParameter("filter", DbType.String, "%" & sText & "%")}
        ' The LEFT JOIN keeps users with no active badge, and only badges with a null deleted_at
        ' take part. DISTINCT folds a user with several matching badges into one row.
        lstRecords.DataSource = GetDataTableBySQL("SELECT DISTINCT users.id, " & GetSQLForFullName() & " AS name FROM users LEFT JOIN badges ON badges.user_id = users.id AND badges.deleted_at IS NULL " &
                                                  "WHERE users.deleted_at IS NULL AND (users.first_name LIKE @filter OR users.last_name LIKE @filter OR badges.badge_no LIKE @filter) ORDER BY name", lstParams)
        ' Assigning DataSource can already select row 0, and setting SelectedIndex to 0 again
        ' raises no change event. For that reason LoadUser is called directly.
        If bSelectFirst AndAlso lstRecords.Items.Count > 0 Then
            lstRecords.SelectedIndex = 0
            LoadUser(CInt(lstRecords.SelectedValue))
        End If
    End Sub

    ''' <summary>
    ''' Selects the first administrator role, for the first login that the program needs.
    ''' </summary>
    Public Sub SetRoleToAdmin()
        ' Before Load has bound the roles, DataSource is not a DataTable and nothing changes.
        ' Otherwise the first is_admin row in name order is selected. If no row has is_admin set,
        ' the current selection stays.
        Dim dt As DataTable = TryCast(cboRole.DataSource, DataTable)
        If dt Is Nothing Then Return
        For i As Integer = 0 To dt.Rows.Count - 1
            If NullToBoolean(dt.Rows(i)("is_admin")) Then
                cboRole.SelectedIndex = i
                Return
            End If
        Next
    End Sub

    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        FilterRecordsList(txtFilter.Text, False)
    End Sub

    Private Sub lstRecords_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstRecords.SelectedIndexChanged
        ' While the DataSource is being bound, SelectedValue can be Nothing or a DataRowView, so
        ' only numeric ids load a user. The id may be Integer or Long depending on the provider.
        If TypeOf lstRecords.SelectedValue Is Integer OrElse TypeOf lstRecords.SelectedValue Is Long Then LoadUser(CInt(lstRecords.SelectedValue))
    End Sub

    ''' <summary>
    ''' A user with several active badges returns several rows, and only the first badge is shown.
    ''' If no row is found, m_iUserID and the fields are left as they were. The login fields are
    ''' cleared because logins are only ever inserted, never loaded for editing.
    ''' </summary>
    Private Sub LoadUser(ByVal iUserID As Integer)
        Dim lstParams As New List(Of DbParameter) From {NewDbParameter("user_id", DbType.Int32, iUserID)}
        Dim rows As DataRowCollection = GetDataRowsBySQL("SELECT users.first_name, users.last_name, badges.badge_no FROM users " &
                                                         "LEFT JOIN badges ON badges.user_id = users.id AND badges.deleted_at IS NULL WHERE users.id = @user_id", lstParams)
        If rows Is Nothing OrElse rows.Count = 0 Then Return
        m_iUserID = iUserID
        txtFirstName.Text = NullToString(rows(0)("first_name"), "")
        txtLastName.Text = NullToString(rows(0)("last_name"), "")
        txtBadgeNo.Text = NullToString(rows(0)("badge_no"), "")
        txtUserName.Text = ""
        txtPassword.Text = ""
    End Sub

    ''' <summary>
    ''' Resets the form so the next Save inserts a new user. The selected role is left unchanged.
    ''' </summary>
    Public Sub btnAddNew_Click(sender As Object, e As EventArgs) Handles btnAddNew.Click
        m_iUserID = -1
        For Each txt As TextBox In {txtFirstName, txtLastName, txtBadgeNo, txtUserName, txtPassword}
            txt.Text = ""
        Next
        txtFirstName.Focus()
    End Sub

    Public Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim sErr As String = ""
        If Not SaveUser(sErr) Then
            MsgBox(sErr)
            Return
        End If
        ' The list is refreshed so a new or renamed user appears, but no record is reselected.
        FilterRecordsList(txtFilter.Text, False)
    End Sub

    ''' <summary>
    ''' Saves the user and the badge, and a login when a login name and a role are given.
    ''' </summary>
    Public Function SaveUser(ByRef sErr As String) As Boolean
        ' A single UTC timestamp is used for every row written by this save.
        Dim dtNow As DateTime = UtcNowForDBInsert()
        If m_iUserID = -1 Then
            ' The badge and login inserts below use m_iUserID as user_id, so it must hold the new
            ' user's id once this call returns.
            If Not InsertRecord(New List(Of String) From {"first_name", "last_name", "created_at", "updated_at"},
                                New List(Of Object) From {txtFirstName.Text, txtLastName.Text, dtNow, dtNow}, "users", g_sConn, 0, Nothing, Nothing, sErr, True, m_iUserID) Then Return False
        Else
            Dim lstUser As New List(Of DbParameter) From {NewDbParameter("first_name", DbType.String, txtFirstName.Text), NewDbParameter("last_name", DbType.String, txtLastName.Text),
                                                          NewDbParameter("now", DbType.DateTime, dtNow), NewDbParameter("user_id", DbType.Int32, m_iUserID)}
            ' A negative result is treated as failure. A result of zero rows, such as when the
            ' user was deleted meanwhile, still counts as success.
            If ExecuteNonQuery("UPDATE users SET first_name = @first_name, last_name = @last_name, updated_at = @now WHERE id = @user_id", lstUser, sErr) < 0 Then Return False
        End If

        ' Each write runs on its own, so a failure here keeps the user row already saved. Because
        ' m_iUserID then holds the id, a retry updates that user. An empty badge box leaves
        ' existing badges untouched.
        If txtBadgeNo.Text <> "" Then
            Dim lstBadge As New List(Of DbParameter) From {NewDbParameter("badge_no", DbType.String, txtBadgeNo.Text), NewDbParameter("now", DbType.DateTime, dtNow),
                                                           NewDbParameter("user_id", DbType.Int32, m_iUserID)}
            ' Update first, insert only if nothing matched. Every active badge of the user gets
            ' the new number. A new badge row is added only when the user has none.
            Dim iRows As Integer = ExecuteNonQuery("UPDATE badges SET badge_no = @badge_no, updated_at = @now WHERE user_id = @user_id AND deleted_at IS NULL", lstBadge, sErr)
            If iRows < 0 Then Return False
            If iRows = 0 AndAlso Not InsertRecord(New List(Of String) From {"user_id", "badge_no", "created_at", "updated_at"},
                                                  New List(Of Object) From {m_iUserID, txtBadgeNo.Text, dtNow, dtNow}, "badges", g_sConn, 0, Nothing, Nothing, sErr) Then Return False
        End If

        ' Every save with a login name and a role inserts another logins row, even if that name
        ' was saved before.
        If txtUserName.Text <> "" AndAlso cboRole.SelectedValue IsNot Nothing Then
            ' A fresh bcrypt salt is made for each login. The salt is stored beside the hash, and
            ' encryption_method stores the enum's integer value.
            Dim sSalt As String = modDatabaseXPE.CreateSalt(modDatabaseXPE.eXPEEncryptionMethod.bcrypt)
            If Not InsertRecord(New List(Of String) From {"username", "first_name", "last_name", "password", "salt", "encryption_method", "role_id", "user_id", "pw_creation_date", "created_at", "updated_at"},
                                New List(Of Object) From {txtUserName.Text, txtFirstName.Text, txtLastName.Text,
                                                          modDatabaseXPE.GetCryptedPassword(sSalt, txtPassword.Text, modDatabaseXPE.eXPEEncryptionMethod.bcrypt), sSalt,
                                                          CInt(modDatabaseXPE.eXPEEncryptionMethod.bcrypt), CInt(cboRole.SelectedValue), m_iUserID, dtNow, dtNow, dtNow},
                                "logins", g_sConn, 0, Nothing, Nothing, sErr) Then Return False
        End If
        Return True
    End Function
End Class
