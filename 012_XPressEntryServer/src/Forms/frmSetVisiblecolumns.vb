''' <summary>
''' Lets the user tick which columns of a grid are shown.
''' </summary>
Public Class frmSetVisiblecolumns
    Inherits System.Windows.Forms.Form

    Friend WithEvents clbColumns As CheckedListBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    Public Sub New()
        clbColumns = New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        btnCancel = New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        Controls.AddRange(New Control() {clbColumns, pnlButtons})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(260, 360)
        StartPosition = FormStartPosition.CenterParent
        Text = "Visible Columns"
    End Sub

    ''' <summary>
    ''' Lists the columns of dgv, ticked when visible. On OK, lstHiddenColumns receives the
    ''' indexes of the columns left unticked.
    ''' </summary>
    Public Function ShowSetVisibleColumns(ByVal dgv As DataGridView, ByVal lstHiddenColumns As List(Of Integer)) As DialogResult
        clbColumns.Items.Clear()
        For Each col As DataGridViewColumn In dgv.Columns
            clbColumns.Items.Add(col.HeaderText, col.Visible)
        Next
        Dim result As DialogResult = ShowDialog()
        If result = DialogResult.OK Then
            lstHiddenColumns.Clear()
            For i As Integer = 0 To clbColumns.Items.Count - 1
                If Not clbColumns.GetItemChecked(i) Then lstHiddenColumns.Add(i)
            Next
        End If
        Return result
    End Function
End Class
