Namespace Ralvaria.Forms

    ''' <summary>A list or combo box entry: the text shown and the record id behind it.</summary>
    Public Class ItemWithID
        Public ReadOnly Property ID As String
        Private ReadOnly m_sText As String

        Public Sub New(sText As String, sID As String)
            m_sText = sText
            ID = sID
        End Sub

        Public Overrides Function ToString() As String
            Return m_sText
        End Function
    End Class

End Namespace
