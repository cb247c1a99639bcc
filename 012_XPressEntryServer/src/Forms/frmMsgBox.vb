''' <summary>
''' A message box with a chosen font size and colours that can close itself after a time.
''' </summary>
Public Class frmMsgBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMessage As Label
    Friend WithEvents picImage As PictureBox
    Friend WithEvents pnlButtons As FlowLayoutPanel
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    ''' <summary>
    ''' Its Tick is handled by btnOK_Click, so a timeout ends the box exactly like pressing OK.
    ''' </summary>
    Friend WithEvents tmrClose As Timer

    ''' <summary>
    ''' The default is Ok, so closing the window from its title bar also returns Ok.
    ''' </summary>
    Private m_result As MsgBoxResult = MsgBoxResult.Ok

    Public Sub New()
        lblMessage = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        picImage = New PictureBox With {.Dock = DockStyle.Left, .SizeMode = PictureBoxSizeMode.Zoom, .Visible = False}
        pnlButtons = New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        btnOK = New Button With {.Text = "OK"}
        btnCancel = New Button With {.Text = "Cancel"}
        ' In right-to-left flow the first control added is placed rightmost, so Cancel is on the
        ' right and OK to its left.
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        tmrClose = New Timer
        Controls.AddRange(New Control() {lblMessage, picImage, pnlButtons})
        ClientSize = New Size(600, 240)
        StartPosition = FormStartPosition.CenterScreen
        TopMost = True
    End Sub

    ''' <summary>
    ''' Shows sText in a box of the given style (OkOnly or OkCancel). Colours left empty keep
    ''' the defaults. With iTimeoutSeconds above 0 the box closes itself as if OK was pressed.
    ''' </summary>
    Public Shared Function MessageBox(ByVal sText As String, ByVal style As MsgBoxStyle, ByVal iFontSize As Integer,
                                      Optional ByVal cForeColor As Color = Nothing, Optional ByVal cBackColor As Color = Nothing,
                                      Optional ByVal cButtonColor As Color = Nothing, Optional ByVal imgIcon As Image = Nothing,
                                      Optional ByVal iTimeoutSeconds As Integer = 0) As MsgBoxResult
        Using frm As New frmMsgBox
            frm.lblMessage.Text = sText
            ' Only the size comes from iFontSize; the font family is the form's own.
            frm.lblMessage.Font = New Font(frm.Font.FontFamily, iFontSize)
            ' Omitted colours default to Nothing, which is Color.Empty, so IsEmpty means the
            ' caller gave no colour.
            If Not cForeColor.IsEmpty Then frm.lblMessage.ForeColor = cForeColor
            If Not cBackColor.IsEmpty Then frm.BackColor = cBackColor
            If Not cButtonColor.IsEmpty Then
                frm.btnOK.BackColor = cButtonColor
                frm.btnCancel.BackColor = cButtonColor
            End If
            If imgIcon IsNot Nothing Then
                frm.picImage.Image = imgIcon
                frm.picImage.Visible = True
            End If
            ' This is a bit test on the OkCancel value 1. OkOnly (0) hides Cancel, while any style
            ' with that bit set shows it.
            frm.btnCancel.Visible = (style And MsgBoxStyle.OkCancel) = MsgBoxStyle.OkCancel
            If iTimeoutSeconds > 0 Then
                ' The interval is in milliseconds; for example, a 5-second timeout gives 5000.
                frm.tmrClose.Interval = iTimeoutSeconds * 1000
                frm.tmrClose.Start()
            End If
            ' ShowDialog blocks until Close, so m_result is read only after a button or the timer
            ' has set it.
            frm.ShowDialog()
            Return frm.m_result
        End Using
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click, tmrClose.Tick
        ' The timer is stopped so that it cannot tick again once the box is closing.
        tmrClose.Stop()
        m_result = MsgBoxResult.Ok
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        m_result = MsgBoxResult.Cancel
        Close()
    End Sub
End Class
