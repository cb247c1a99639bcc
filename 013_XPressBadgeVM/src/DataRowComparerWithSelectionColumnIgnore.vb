' Compares DataRows by their field values while treating a true SelectedForPrinting column as
' false, so a row ticked for printing matches its unticked copy. GetHashCode joins the fields into
' one string and hashes that string. Equals compares field arrays element by element. Rows that
' Equals accepts always join to the same string, so equal rows share a hash.
Imports System.Linq

Public Class DataRowComparerWithSelectionColumnIgnore
    ''' <summary>
    ''' Joining with no separator means fields "ab","c" and "a","bc" give the same hash; Equals
    ''' still tells those rows apart.
    ''' </summary>
    Public Overloads Function GetHashCode(row As DataRow) As Integer
        If row.Table.Columns.Contains("SelectedForPrinting") AndAlso CBool(row("SelectedForPrinting")) Then
            ' The edit goes into a clone, so the row's own SelectedForPrinting value stays as it
            ' was.
            Dim itemArray = DirectCast(row.ItemArray.Clone, Object())
            itemArray(row.Table.Columns.IndexOf("SelectedForPrinting")) = False
            Return String.Join("", itemArray).GetHashCode
        Else
            Return String.Join("", row.ItemArray).GetHashCode
        End If

    End Function
    Public Overloads Function Equals(leftRow As System.Data.DataRow, rightRow As System.Data.DataRow) As Boolean
        Dim leftItemArray As Object()
        If leftRow.Table.Columns.Contains("SelectedForPrinting") AndAlso CBool(leftRow("SelectedForPrinting")) Then
            leftItemArray = DirectCast(leftRow.ItemArray.Clone(), Object())
            leftItemArray(leftRow.Table.Columns.IndexOf("SelectedForPrinting")) = False
        Else
            leftItemArray = DirectCast(leftRow.ItemArray.Clone(), Object())
        End If

        Dim rightItemArray As Object()
        If rightRow.Table.Columns.Contains("SelectedForPrinting") AndAlso CBool(rightRow("SelectedForPrinting")) Then
            rightItemArray = DirectCast(rightRow.ItemArray.Clone(), Object())
            rightItemArray(rightRow.Table.Columns.IndexOf("SelectedForPrinting")) = False
        Else
            rightItemArray = DirectCast(rightRow.ItemArray.Clone(), Object())
        End If
        ' SequenceEqual uses each element's Equals, so a boxed Integer 5 matches another Integer 5
        ' but not a Long 5.
        Return leftItemArray.SequenceEqual(rightItemArray)
    End Function
    ''' <summary>
    ''' Any pair that is not two DataRows falls back to ordinary Object.Equals.
    ''' </summary>
    Public Overloads Function Equals(objA As Object, objB As Object) As Boolean
        Return Object.Equals(objA, objB)
    End Function
End Class
