Imports System.Data
Imports GalaSoft.MvvmLight.Messaging
Imports XPressBadge.VM
Imports Xunit

Public Class ViewModelTests

    <Fact>
    Public Sub ToolBoxVM_ListsTheToolsAndSymbolsAndHandsOutACopyOfTheChosenOne()
        Dim toolbox As New ToolBoxVM()
        Assert.Equal(ToolBoxVM.ToolContentId, toolbox.ContentId)
        Assert.Equal("Toolbox", toolbox.Title)
        ' The first eight tools must be these shape types, in this order. The remaining entries
        ' include 126 symbols.
        Assert.Equal({GetType(Ellipse), GetType(Line), GetType(Label), GetType(Image), GetType(NGon), GetType(Rectangle), GetType(Barcode), GetType(Magstripe)},
                     toolbox.Tools.Take(8).Select(Function(t) t.GetType()))
        Dim symbols = toolbox.Tools.OfType(Of Symbol)().ToList()
        Assert.Equal(126, symbols.Count)
        ' Distinct keeps first-appearance order, so this also checks the order in which the
        ' categories first occur.
        Assert.Equal({"Stars", "Arrows", "Math", "Flowchart", "Callouts", "Rectangles", "Ribbons", "Miscellaneous", "Shapes"}, symbols.Select(Function(s) s.Category).Distinct())

        Dim raised As New List(Of String)
        AddHandler toolbox.PropertyChanged, Sub(sender, e) raised.Add(e.PropertyName)
        ' With nothing selected, IsToolSelected is false and no clone is handed out.
        Assert.False(toolbox.IsToolSelected)
        Assert.Null(toolbox.GetSelectedToolClone())
        Dim heart = symbols.Single(Function(s) s.SymbolType = SymbolType.Heart)
        ' Selecting a tool raises exactly two notifications, SelectedTool and then IsToolSelected.
        toolbox.SelectedTool = heart
        Assert.Equal({"SelectedTool", "IsToolSelected"}, raised)
        Assert.True(toolbox.IsToolSelected)
        ' The clone is a new Symbol object that keeps the symbol type and category of the selected
        ' one.
        Dim placed = Assert.IsType(Of Symbol)(toolbox.GetSelectedToolClone())
        Assert.NotSame(heart, placed)
        Assert.Equal(SymbolType.Heart, placed.SymbolType)
        Assert.Equal("Miscellaneous", placed.Category)
    End Sub

    <Fact>
    Public Sub ToolVM_TakesTheActiveDrawingAndFollowsTheDrawingChangedMessage()
        Dim first As New DrawingVM(), second As New DrawingVM()
        ' The toolbox starts from the main window's active drawing.
        Dim toolbox As New ToolBoxVM(New MainWindowVM With {.ActiveDrawing = first})
        Assert.Same(first, toolbox.Drawing)
        Dim raised As New List(Of String)
        AddHandler toolbox.PropertyChanged, Sub(sender, e) raised.Add(e.PropertyName)

        ' Messenger.Default is process-wide, so these sends reach every registered recipient. A
        ' DrawingClosed message leaves the drawing unchanged.
        Messenger.Default.Send(New ApplicationMessage(Of DrawingVM)(ApplicationMessageType.DrawingClosed, second))
        Assert.Same(first, toolbox.Drawing)
        Messenger.Default.Send(New ApplicationMessage(Of DrawingVM)(ApplicationMessageType.DrawingChanged, second))
        Assert.Same(second, toolbox.Drawing)
        ' Sending DrawingChanged again with the drawing already in place raises no second
        ' notification, so only one "Drawing" is recorded.
        Messenger.Default.Send(New ApplicationMessage(Of DrawingVM)(ApplicationMessageType.DrawingChanged, second))
        Assert.Equal({"Drawing"}, raised)
    End Sub

    <Fact>
    Public Sub DataRowComparerWithSelectionColumnIgnore_ComparesRowsWithoutTheirPrintSelection()
        Dim dt As New DataTable()
        dt.Columns.Add("name", GetType(String))
        dt.Columns.Add("SelectedForPrinting", GetType(Boolean))
        dt.Rows.Add("Pat Lee", True)
        dt.Rows.Add("Pat Lee", False)
        dt.Rows.Add("Sam Roe", False)
        ' Wrapping the table hands back its rows as DataRowSelect objects.
        Dim rows = New DataTableSelect(dt).Rows
        Assert.IsType(Of DataRowSelect)(rows(0))
        Dim comparer As New DataRowComparerWithSelectionColumnIgnore()
        ' Rows 0 and 1 differ only in SelectedForPrinting, so they compare equal and hash alike.
        ' Rows 1 and 2 differ in name.
        Assert.True(comparer.Equals(rows(0), rows(1)))
        Assert.Equal(comparer.GetHashCode(rows(0)), comparer.GetHashCode(rows(1)))
        Assert.False(comparer.Equals(rows(1), rows(2)))
    End Sub

End Class
