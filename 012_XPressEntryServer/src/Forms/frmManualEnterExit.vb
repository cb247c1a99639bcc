Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities.modGeneral

''' <summary>
''' Enters a user into a zone, or exits the user to the outside zone, by hand: the move is saved
''' as a granted badge activity of the server's own reader and the user's occupancy follows it.
''' </summary>
Public Class frmManualEnterExit
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboUser As ComboBox
    Friend WithEvents cboZone As ComboBox
    Friend WithEvents btnEnter As Button
    Friend WithEvents btnExit As Button

    Public Sub New()
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
        ' DropDownList allows only listed entries, so SelectedValue is always an id from the query
        ' or Nothing.
        cboUser = New ComboBox With {.Width = 300, .DropDownStyle = ComboBoxStyle.DropDownList}
        cboZone = New ComboBox With {.Width = 300, .DropDownStyle = ComboBoxStyle.DropDownList}
        btnEnter = New Button With {.Text = "Enter"}
        btnExit = New Button With {.Text = "Exit"}
        pnl.Controls.AddRange(New Control() {New Label With {.Text = "User", .AutoSize = True}, cboUser,
                                             New Label With {.Text = "Zone", .AutoSize = True}, cboZone, btnEnter, btnExit})
        Controls.Add(pnl)
        ClientSize = New Size(320, 200)
        Text = "Manual Enter / Exit"
    End Sub

    Private Sub frmManualEnterExit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' DisplayMember and ValueMember are set before DataSource, so SelectedValue gives the id
        ' column of the bound row.
        cboUser.DisplayMember = "name"
        cboUser.ValueMember = "id"
        ' The name column is the expression from GetSQLForFullName, and ORDER BY uses its alias.
        cboUser.DataSource = GetDataTableBySQL("SELECT id, " & GetSQLForFullName() & " AS name FROM users WHERE deleted_at IS NULL ORDER BY name")
        cboZone.DisplayMember = "name"
        cboZone.ValueMember = "id"
        ' Outside zones are left out of this list. Exit finds the outside zone with its own query.
        cboZone.DataSource = GetDataTableBySQL("SELECT id, name FROM zones WHERE deleted_at IS NULL AND zone_outside = 0 ORDER BY name")
    End Sub

    Private Sub btnEnter_Click(sender As Object, e As EventArgs) Handles btnEnter.Click
        ' When either list is empty, nothing is selected and nothing happens.
        If cboUser.SelectedValue Is Nothing OrElse cboZone.SelectedValue Is Nothing Then Return
        Dim sErr As String = ""
        If Not EnterUserIntoZone(CInt(cboUser.SelectedValue), CInt(cboZone.SelectedValue), sErr) Then MsgBox(sErr)
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        If cboUser.SelectedValue Is Nothing Then Return
        Dim sErr As String = ""
        ' The outside zone used is the non-deleted one with the lowest id. For example, with
        ' outside zones 3 and 7, the user is moved to 3.
        Dim rows As DataRowCollection = GetDataRowsBySQL("SELECT id FROM zones WHERE zone_outside <> 0 AND deleted_at IS NULL ORDER BY id")
        If rows Is Nothing OrElse rows.Count = 0 Then
            MsgBox("No outside zone is defined")
        ElseIf Not EnterUserIntoZone(CInt(cboUser.SelectedValue), CInt(rows(0)("id")), sErr) Then
            MsgBox(sErr)
        End If
    End Sub

    ''' <summary>
    ''' Saves, through the service host, a granted badge activity of the server's reader that moves
    ''' the user from the current zone to iZoneID.
    ''' </summary>
    Public Function EnterUserIntoZone(ByVal iUserID As Integer, ByVal iZoneID As Integer, ByRef sErr As String) As Boolean
        ' The user id is passed as a parameter, not joined into the SQL text.
        Dim lstParams As New List(Of DbParameter) From {NewDbParameter("user_id", DbType.Int32, iUserID)}
        ' The LEFT JOINs keep the user when there is no badge or occupancy row, and those columns
        ' then come back as DBNull. A user with several non-deleted badges gives several rows, of
        ' which only the first is used below.
        Dim rowsUser As DataRowCollection = GetDataRowsBySQL("SELECT users.first_name, users.last_name, badges.id AS badge_id, badges.badge_no, user_occupancy.current_zone_id " &
                                                            "FROM users LEFT JOIN badges ON badges.user_id = users.id AND badges.deleted_at IS NULL " &
                                                            "LEFT JOIN user_occupancy ON user_occupancy.id = users.id WHERE users.id = @user_id", lstParams)
        ' An unknown user id returns False with the message in sErr, and nothing is saved.
        If rowsUser Is Nothing OrElse rowsUser.Count = 0 Then
            sErr = "User not found: " & iUserID
            Return False
        End If
        Dim dr As DataRow = rowsUser(0)
        Dim act As Ralvaria.Models.ActivityData = Nothing
        ' The name is sent as "last, first". A missing badge becomes id -1 and number "", and an
        ' unknown current zone becomes -1. The activity is marked as granted (True) on the reader
        ' from FindOrCreateServerReader, and sErr is handed on to SaveEntryActivity, whose result
        ' is returned.
        Return GetServiceHost().SaveEntryActivity(iUserID, NullToString(dr("last_name"), "") & ", " & NullToString(dr("first_name"), ""), NullToInteger(dr("badge_id"), -1),
                                                  NullToString(dr("badge_no"), ""), True, modDatabaseXPE.FindOrCreateServerReader(), -1, UtcNowForDBInsert(),
                                                  NullToInteger(dr("current_zone_id"), -1), iZoneID, act, "Manual", 0, 0, "", "", Nothing, Nothing, sErr, "", "", "", -1)
    End Function
End Class
