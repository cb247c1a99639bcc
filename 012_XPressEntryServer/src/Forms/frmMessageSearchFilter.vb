''' <summary>
''' Chooses the filter of the Messages tab. The chosen filter is returned as the "WhereClause"
''' entry of the parameters, a condition that follows " WHERE".
''' </summary>
Public Class frmMessageSearchFilter
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkUnacknowledged As CheckBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    Public Sub New()
        chkUnacknowledged = New CheckBox With {.Text = "Only unacknowledged messages", .Location = New Point(12, 12), .AutoSize = True}
        btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(96, 44)}
        btnCancel = New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(177, 44)}
        Controls.AddRange(New Control() {chkUnacknowledged, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(264, 78)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Text = "Message Filter"
    End Sub

    Public Function ShowMessageSearchFilterForm(ByRef dicParameters As Dictionary(Of String, String)) As DialogResult
        ' dicParameters is ByRef, so a caller that passed Nothing gets the new dictionary back.
        If dicParameters Is Nothing Then dicParameters = New Dictionary(Of String, String)
        ' The box is ticked only when the saved "Unacknowledged" value is exactly "1".
        chkUnacknowledged.Checked = dicParameters.ContainsKey("Unacknowledged") AndAlso dicParameters("Unacknowledged") = "1"
        Dim result As DialogResult = ShowDialog()
        If result = DialogResult.OK Then
            ' Both keys are written only on OK; Cancel leaves the dictionary as it was.
            dicParameters("Unacknowledged") = If(chkUnacknowledged.Checked, "1", "0")
            ' The condition starts with a space and uses the alias m. Unticked gives "", meaning
            ' no condition.
            dicParameters("WhereClause") = If(chkUnacknowledged.Checked, " m.acknowledged = 0", "")
        End If
        Return result
    End Function
End Class
