Imports System.Data

''' <summary>A table of badge data whose rows are DataRowSelect, filled from another table.</summary>
Public Class DataTableSelect
    Inherits DataTable

    Public Sub New(dt As DataTable)
        MyBase.New()
        For Each col As DataColumn In dt.Columns
            Columns.Add(col.ColumnName, col.DataType)
        Next
        For Each dr As DataRow In dt.Rows
            Rows.Add(dr.ItemArray)
        Next
    End Sub

    Protected Overrides Function GetRowType() As Type
        Return GetType(DataRowSelect)
    End Function

    Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
        Return New DataRowSelect(builder)
    End Function
End Class

''' <summary>A row of a DataTableSelect.</summary>
Public Class DataRowSelect
    Inherits DataRow

    Protected Friend Sub New(builder As DataRowBuilder)
        MyBase.New(builder)
    End Sub
End Class

''' <summary>What a DataRowSelectChangingHandler is told when the selection of rows changes.</summary>
Public Class DataRowSelectChangingEventArgs
    Inherits EventArgs
End Class
