Imports System.Windows.Forms
Imports Ralvaria.Models

Namespace DataManagerBase

    ''' <summary>
    ''' The custom-field mapping area of a data manager's settings dialog: one row a field of the
    ''' access-control system, with the local field or UDF ("Name (UDFn)") it fills.
    ''' </summary>
    Public Class ctlCustomFields
        Inherits Windows.Forms.UserControl

        Private ReadOnly m_dgv As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False}

        Public Sub New()
            m_dgv.Columns.Add("source", "Field")
            m_dgv.Columns.Add("destination", "Maps to")
            m_dgv.Columns(0).ReadOnly = True
            Controls.Add(m_dgv)
        End Sub

        ''' <summary>Shows the mapping ht (field: destination) and a row for each other field of lstFields; lstUDFs name the UDFs a row may map to.</summary>
        Public Sub LoadDictionaryOfCustomFields(ht As Hashtable, lstFields As List(Of String), oReserved As Object, lstUDFs As List(Of UDFData))
            m_dgv.Rows.Clear()
            Dim hsShown As New HashSet(Of String)
            For Each sKey As String In If(ht, New Hashtable).Keys
                m_dgv.Rows.Add(sKey, ht(sKey))
                hsShown.Add(sKey)
            Next
            For Each sField In If(lstFields, New List(Of String))
                If hsShown.Add(sField) Then m_dgv.Rows.Add(sField, "")
            Next
            m_dgv.Columns(1).ToolTipText = String.Join(", ", If(lstUDFs, New List(Of UDFData)).Select(Function(u) u.name & " (UDF" & u.display_index & ")"))
        End Sub

        ''' <summary>The mapping shown: each field with a destination.</summary>
        Public Function GetDictionaryOfCustomFields(oReserved As Object) As Hashtable
            Dim ht As New Hashtable
            For Each row As DataGridViewRow In m_dgv.Rows
                Dim sDest = Convert.ToString(row.Cells(1).Value)
                If sDest <> "" Then ht(Convert.ToString(row.Cells(0).Value)) = sDest
            Next
            Return ht
        End Function
    End Class

End Namespace
