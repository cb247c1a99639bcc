' Event handlers on the OnGuard data setup form that create logical sources and devices for
' readers, delete and list XPressEntry business event subscriptions, and toggle the vehicle and
' gender sync controls. The connection handlers share the form's _testConnect object: only the
' create handler calls CreateOrLoadTestConnect first, so the delete and check handlers need
' _testConnect already set.
Imports Ralvaria.Forms

Partial Public Class frmOnGuardDataSetup
    Inherits System.Windows.Forms.Form

    Private Sub btnAlarmCreateLogicalSourceAndDevice_Click(sender As Object, e As EventArgs) Handles btnAlarmCreateLogicalSourceAndDevice.Click
        Dim message As String = ""

        ' Only an empty prefix is rejected, and that happens before any confirmation or
        ' connection; a prefix of spaces passes.
        If txtAlarmLogicalDeviceReaderPrefix.Text = "" Then
            MsgBox("Please add Logical Device Reader Prefix")
            Return
        End If

        If MsgBox("This will create a Logical Devices for all readers", MsgBoxStyle.YesNo, "Are you Sure?") = MsgBoxResult.Yes Then
            CreateOrLoadTestConnect()

            ' GetStatus must succeed before anything is created, and the same message variable
            ' carries either the connection error or the text that CreateLogicalSourceAndDevices
            ' returns.
            If _testConnect.GetStatus(message) Then
                If _testConnect.CreateLogicalSourceAndDevices(message) Then
                    MsgBox("Success :" & message)
                Else
                    MsgBox("Failure:" & vbNewLine & message)
                End If
            Else
                MsgBox("Error Connecting: " & message)
            End If
        End If
    End Sub

    Private Sub chkEnableVehiclesFromBadgeTypes_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableVehiclesFromBadgeTypes.CheckedChanged
        ' Defaults go only into empty boxes, so values the user typed survive, and they are filled
        ' on both checking and unchecking.
        grbVehicles.Enabled = chkEnableVehiclesFromBadgeTypes.Checked
        If String.IsNullOrEmpty(txtVehicleLicPlate.Text) Then
            txtVehicleLicPlate.Text = "SSNO"
        End If
        If String.IsNullOrEmpty(txtVehicleType.Text) Then
            txtVehicleType.Text = "ADDRESS"
        End If
        If String.IsNullOrEmpty(txtVehicleID.Text) Then
            txtVehicleID.Text = "MIDNAME"
        End If
    End Sub

    Private Sub btnDeleteSubscription_Click(sender As Object, e As EventArgs) Handles btnDeleteSubscription.Click
        ' The match ignores case, so a description such as "Main XPRESSENTRY sub" passes.
        If Not txtSubName.Text.ToLower.Contains("xpressentry") Then
            MsgBox("Subscription Description must contain XPressEntry")
            Exit Sub
        End If
        Dim result As MsgBoxResult = MsgBox("This will delete the OpenAccess Business Event Subscription with description " & txtSubName.Text & ". This may affect other XPressEntry subscriptions. Are you sure you want to continue?", MsgBoxStyle.YesNo, "Delete Subscription")
        If result = MsgBoxResult.Yes Then
            Dim errorMessage As String = ""
            ' The result of GetStatus is not checked; success is judged only by errorMessage being
            ' empty after both calls.
            _testConnect.GetStatus(errorMessage)
            _testConnect.deleteSubscription(errorMessage, txtSubName.Text)
            If errorMessage.Equals("") Then
                MessageBox.Show("Subscription with Description " & txtSubName.Text & " Deleted")
            Else
                MessageBox.Show("Error Deleting Subscription: " & errorMessage)
            End If
        End If
    End Sub

    Private Sub btnCheckSubscriptions_Click(sender As Object, e As EventArgs) Handles btnCheckSubscriptions.Click
        Dim message As String = ""

        Dim subRec As List(Of String) = _testConnect.getSubscription(message)

        ' A Nothing list and an empty list both count as a failure, so finding no matching
        ' subscriptions shows the error text.
        If subRec Is Nothing OrElse subRec.Count = 0 Then
            MsgBox("Error Retrieving List of Subscriptions related to XPressEntry: " & message)
            Exit Sub

        End If

        Dim subString = ""
        For Each subElement In subRec
            subString = subString + subElement + vbNewLine
        Next
        MsgBox("List of Subscriptions related to XPressEntry: " & vbNewLine & subString)
    End Sub

    Private Sub chkUserGenderSync_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableUserGenderSync.CheckedChanged
        ' The gender field list can be chosen only while gender sync is checked.
        cboUserGenderFields.Enabled = chkEnableUserGenderSync.Checked
    End Sub

End Class
