''' <summary>
''' A column header cell that filters its column by one value: a right-click lists "(All)" and
''' the options, and GetFilter gives the choice as a condition "[Column]='value'".
''' </summary>
Public Class cFilterColumnHeaderCell
    Inherits DataGridViewColumnHeaderCell

    ''' <summary>
    ''' Raised after a menu pick has stored the new value, so a handler can read GetFilter straight
    ''' away.
    ''' </summary>
    Public Event FilterUpdated(ByVal sender As Object)

    ''' <summary>
    ''' While False, right-clicks open no menu.
    ''' </summary>
    Public Property FilteringEnabled As Boolean = False

    Private m_lstOptions As ArrayList
    ''' <summary>
    ''' Both "" and "(All)" mean the column is unfiltered.
    ''' </summary>
    Private m_sSelectedValue As String = ""

    Public Sub New(ByVal oldHeaderCell As DataGridViewColumnHeaderCell, ByVal lstOptions As ArrayList)
        Value = oldHeaderCell.Value
        Style = oldHeaderCell.Style
        ToolTipText = oldHeaderCell.ToolTipText
        ' The list is held by reference, so later changes to it show up the next time the menu
        ' opens.
        m_lstOptions = lstOptions
    End Sub

    Public Function GetSelectedFilterValue() As String
        Return m_sSelectedValue
    End Function

    ''' <summary>
    ''' "" when the column is not filtered, else e.g. "[Type]='Error'".
    ''' </summary>
    Public Function GetFilter() As String
        If m_sSelectedValue = "" OrElse m_sSelectedValue = "(All)" Then Return ""
        ' Quotes are doubled, e.g. O'Neil gives [Name]='O''Neil'.
        Return "[" & OwningColumn.DataPropertyName & "]='" & m_sSelectedValue.Replace("'", "''") & "'"
    End Function

    Public Sub ResetFilter()
        ' No FilterUpdated is raised here.
        m_sSelectedValue = ""
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseClick(e)
        If Not FilteringEnabled OrElse e.Button <> MouseButtons.Right OrElse DataGridView Is Nothing Then Return
        Dim cms As New ContextMenuStrip
        ' "(All)" always comes first, then the options in list order.
        For Each sOption As String In New String() {"(All)"}.Concat(m_lstOptions.Cast(Of String)())
            Dim item As ToolStripMenuItem = CType(cms.Items.Add(sOption), ToolStripMenuItem)
            item.Checked = (sOption = m_sSelectedValue)
            AddHandler item.Click, Sub(s As Object, ev As EventArgs)
                                       ' The item text becomes the filter value, so picking
                                       ' "(All)" makes GetFilter return "".
                                       m_sSelectedValue = CType(s, ToolStripItem).Text
                                       RaiseEvent FilterUpdated(Me)
                                   End Sub
        Next
        ' Row -1 gives the header cell's rectangle, and adding the cell-relative click offset puts
        ' the menu at the pointer.
        Dim rect As Rectangle = DataGridView.GetCellDisplayRectangle(ColumnIndex, -1, False)
        cms.Show(DataGridView, New Point(rect.Left + e.X, rect.Top + e.Y))
    End Sub
End Class
