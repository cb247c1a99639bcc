''' <summary>
''' Compares a handheld's database file with the server database (cHandheldDatabaseCompare) and
''' lists the results.
''' </summary>
Public Class frmCheckHandheldDatabase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compare hands the text of this box to RunCheckDatabase exactly as it stands, even when it is
    ''' empty.
    ''' </summary>
    Friend WithEvents txtFile As TextBox
    Friend WithEvents btnBrowse As Button
    Friend WithEvents btnCompare As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lsvResults As ListView

    Public Sub New()
        Dim pnlTop As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        txtFile = New TextBox With {.Width = 360}
        btnBrowse = New Button With {.Text = "Browse"}
        btnCompare = New Button With {.Text = "Compare"}
        btnCancel = New Button With {.Text = "Cancel", .Enabled = False}
        pnlTop.Controls.AddRange(New Control() {txtFile, btnBrowse, btnCompare, btnCancel})
        lsvResults = New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        lsvResults.Columns.Add("Type", 80)
        lsvResults.Columns.Add("Handheld", 160)
        lsvResults.Columns.Add("Server", 160)
        lsvResults.Columns.Add("Result", 300)
        Controls.AddRange(New Control() {lsvResults, pnlTop})
        ClientSize = New Size(720, 480)
        Text = "Check Handheld Database"
        ' The handlers are attached to events of the cHandheldDatabaseCompare type, not to an
        ' instance. Finished and Cancelled both go to OnComparisonEnded, so the buttons are reset
        ' however the comparison ends.
        AddHandler cHandheldDatabaseCompare.CompareEvent, AddressOf OnCompareEvent
        AddHandler cHandheldDatabaseCompare.ComparisonFinished, AddressOf OnComparisonEnded
        AddHandler cHandheldDatabaseCompare.ComparisonCancelled, AddressOf OnComparisonEnded
    End Sub

    Private Sub frmCheckHandheldDatabase_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The comparison is cancelled first, and then the three handlers added in the constructor
        ' are detached. The type's events hold delegates to this form, so without RemoveHandler
        ' they would keep pointing at the closed form.
        cHandheldDatabaseCompare.CancelCheckDatabase()
        RemoveHandler cHandheldDatabaseCompare.CompareEvent, AddressOf OnCompareEvent
        RemoveHandler cHandheldDatabaseCompare.ComparisonFinished, AddressOf OnComparisonEnded
        RemoveHandler cHandheldDatabaseCompare.ComparisonCancelled, AddressOf OnComparisonEnded
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using dlg As New OpenFileDialog With {.Filter = "Handheld database (*.db3;*.db)|*.db3;*.db|All files (*.*)|*.*"}
            If dlg.ShowDialog() = DialogResult.OK Then txtFile.Text = dlg.FileName
        End Using
    End Sub

    Private Sub btnCompare_Click(sender As Object, e As EventArgs) Handles btnCompare.Click
        ' Earlier results are cleared. Compare stays disabled until OnComparisonEnded runs, so
        ' this form starts only one comparison at a time.
        lsvResults.Items.Clear()
        btnCompare.Enabled = False
        btnCancel.Enabled = True
        cHandheldDatabaseCompare.RunCheckDatabase(txtFile.Text)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        cHandheldDatabaseCompare.CancelCheckDatabase()
    End Sub

    ''' <summary>
    ''' Raised on the comparison's worker thread, so the row is added on the UI thread.
    ''' </summary>
    Private Sub OnCompareEvent(ByVal sType As String, ByVal sHandheld As String, ByVal sServer As String, ByVal sResult As String, ByVal r As cHandheldDatabaseCompare.COMPARE_RESULT)
        If InvokeRequired Then
            ' BeginInvoke queues this same method, with the same arguments, on the UI thread and
            ' returns at once, so the worker thread is not held up. On the UI thread
            ' InvokeRequired is False, and the row is added below.
            BeginInvoke(New Action(Of String, String, String, String, cHandheldDatabaseCompare.COMPARE_RESULT)(AddressOf OnCompareEvent), sType, sHandheld, sServer, sResult, r)
            Return
        End If
        Dim item As New ListViewItem(New String() {sType, sHandheld, sServer, sResult})
        ' Only BAD results are drawn in red; every other result keeps the list's default colour.
        If r = cHandheldDatabaseCompare.COMPARE_RESULT.BAD Then item.ForeColor = Color.Red
        lsvResults.Items.Add(item)
    End Sub

    Private Sub OnComparisonEnded()
        If InvokeRequired Then
            ' The call is moved to the UI thread in the same way as in OnCompareEvent. Compare is
            ' then enabled again and Cancel disabled, whether the comparison finished or was
            ' cancelled.
            BeginInvoke(New Action(AddressOf OnComparisonEnded))
            Return
        End If
        btnCompare.Enabled = True
        btnCancel.Enabled = False
    End Sub
End Class
