''' <summary>
''' The cardholder field mapping as the settings store it (custom_mappings): source and
''' destination fields in turn, "FIRSTNAME,first_name,LASTNAME,last_name".
''' </summary>
Public Class OnGuardTableMapping
    Private ReadOnly m_lstSources As New List(Of String)
    Private ReadOnly m_lstDestinations As New List(Of String)

    Public Sub New(sMappings As String)
        Dim arr = If(sMappings, "").Split(","c)
        For i = 0 To arr.Length - 2 Step 2
            m_lstSources.Add(arr(i).Trim())
            m_lstDestinations.Add(arr(i + 1).Trim())
        Next
    End Sub

    Public Function getSize() As Integer
        Return m_lstSources.Count
    End Function

    Public Function getSource(i As Integer) As String
        Return m_lstSources(i)
    End Function

    Public Function getDestination(i As Integer) As String
        Return m_lstDestinations(i)
    End Function
End Class
