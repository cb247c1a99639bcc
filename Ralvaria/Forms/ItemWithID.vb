Imports System.Windows.Forms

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

        ''' <summary>The text shown.</summary>
        Public ReadOnly Property Name As String
            Get
                Return m_sText
            End Get
        End Property

        ''' <summary>Selects the entry of a combo box whose ID (or, with bByText, whose text) is oValue; none when no entry has it.</summary>
        Public Shared Sub SetComboEntry(cbo As ComboBox, oValue As Object, bByText As Boolean)
            cbo.SelectedIndex = -1
            For i = 0 To cbo.Items.Count - 1
                Dim itm = TryCast(cbo.Items(i), ItemWithID)
                If itm IsNot Nothing AndAlso If(bByText, itm.ToString(), itm.ID) = Convert.ToString(oValue) Then
                    cbo.SelectedIndex = i
                    Return
                End If
            Next
        End Sub

        ''' <summary>The index of the entry of a list box with the ID of itm; -1 when there is none.</summary>
        Public Shared Function GetListEntryIndex(itm As ItemWithID, lst As ListBox) As Integer
            For i = 0 To lst.Items.Count - 1
                Dim o = TryCast(lst.Items(i), ItemWithID)
                If o IsNot Nothing AndAlso o.ID = itm.ID Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The ID of the selected entry of a combo box; oDefault when none is selected.</summary>
        Public Shared Function GetComboIDValue(cbo As ComboBox, oDefault As Object) As Object
            Dim itm = TryCast(cbo.SelectedItem, ItemWithID)
            Return If(itm Is Nothing, oDefault, itm.ID)
        End Function
    End Class

End Namespace
