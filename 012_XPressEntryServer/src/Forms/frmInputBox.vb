Namespace Global.Ralvaria.Forms

    ''' <summary>
    ''' A small dialog that asks for one line of text.
    ''' </summary>
    Public Class frmInputBox
        Inherits System.Windows.Forms.Form

        Friend WithEvents lblPrompt As Label
        Friend WithEvents txtInput As TextBox
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button
        Friend WithEvents btnPaste As Button

        ''' <summary>
        ''' With the default of 0, OK stays enabled for any text unless ShowInputForm sets a
        ''' minimum.
        ''' </summary>
        Private m_iMinLength As Integer = 0
        ''' <summary>
        ''' This is the text the Paste button copies into the input box.
        ''' </summary>
        Private m_sPasteText As String = ""

        Public Sub New()
            lblPrompt = New Label With {.Location = New Point(8, 8), .AutoSize = True}
            txtInput = New TextBox With {.Location = New Point(8, 32), .Width = 280}
            btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(132, 60)}
            btnCancel = New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(212, 60)}
            ' The Paste button stays hidden unless ShowInputForm is called with bPasteOption True.
            btnPaste = New Button With {.Text = "Paste", .Location = New Point(8, 60), .Visible = False}
            Controls.AddRange(New Control() {lblPrompt, txtInput, btnOK, btnCancel, btnPaste})
            AcceptButton = btnOK
            CancelButton = btnCancel
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False
            MinimizeBox = False
        End Sub

        ''' <summary>
        ''' Shows the prompt and returns the text typed, or "" when cancelled. iMaxLength -1 means
        ''' no limit; OK is enabled only once the text has iMinLength characters.
        ''' </summary>
        Public Shared Function ShowInputForm(ByVal sPrompt As String, ByVal bPasteOption As Boolean, ByVal sDefaultText As String, ByVal sPasteText As String,
                                             ByRef result As DialogResult, ByVal iWidth As Integer, ByVal iHeight As Integer,
                                             ByVal iMinLength As Integer, ByVal iMaxLength As Integer) As String
            Using frm As New frmInputBox
                frm.Text = sPrompt
                frm.lblPrompt.Text = sPrompt
                ' The width is at least 300, and the height is iHeight minus 30 but at least 92.
                ' For example, iWidth 250 and iHeight 100 give 300 by 92, because 100 - 30 = 70 is
                ' below 92.
                frm.ClientSize = New Size(Math.Max(iWidth, 300), Math.Max(iHeight - 30, 92))
                frm.m_iMinLength = iMinLength
                frm.m_sPasteText = sPasteText
                frm.btnPaste.Visible = bPasteOption
                ' A limit is set only for values above 0, so -1 (or 0) leaves the TextBox's own
                ' limit in place.
                If iMaxLength > 0 Then frm.txtInput.MaxLength = iMaxLength
                frm.txtInput.Text = sDefaultText.Trim()
                result = frm.ShowDialog()
                ' Cancel or closing the window returns "". The caller tells that apart from an
                ' empty OK only through result.
                If result <> DialogResult.OK Then Return ""
                Return frm.txtInput.Text
            End Using
        End Function

        Private Sub txtInput_TextChanged(sender As Object, e As EventArgs) Handles txtInput.TextChanged
            ' The untrimmed length is compared. For example, with a minimum of 4, "abc" keeps OK
            ' disabled and "abcd" enables it.
            btnOK.Enabled = txtInput.Text.Length >= m_iMinLength
        End Sub

        Private Sub btnPaste_Click(sender As Object, e As EventArgs) Handles btnPaste.Click
            ' Setting Text raises TextChanged, so OK is checked again against the minimum length.
            txtInput.Text = m_sPasteText
        End Sub
    End Class

End Namespace
