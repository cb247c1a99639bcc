' Declares two enumerations: the kinds of message the application passes around, from status and
' unit changes to drawing, toolbox, printing and data-source events, and the four docking edges.
Imports Microsoft.Practices.ServiceLocation

Public Enum ApplicationMessageType
    StatusMessage
    UnitChanged
    DrawingFlipped1
    DrawingFlipped2
    LoadLayout
    SaveLayout
    ShowNewDrawingDialog
    DrawingClosed
    ActiveDrawingChanged
    ToolboxItemSelected
    ToolboxItemUnselected
    ToolboxItemDoubleClicked
    DataSourceTableChanging
    PrintDrawing
    PrintPreviewDrawing
    PrintDrawingWithConfig
    DesignerSurfaceMouseDown
    ExportToBitmap
    AppRegistered
    DataSourceTableChanged
    DrawingChanged
End Enum

Public Enum DockSide
    Left
    Top
    Right
    Bottom
End Enum
