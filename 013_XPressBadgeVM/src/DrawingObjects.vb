''' <summary>An object of a badge drawing; the toolbox holds one of each kind as a prototype.</summary>
Public MustInherit Class DrawingObject
    Public Property Category As String

    ''' <summary>A copy of this object, to be placed on a drawing.</summary>
    Public Overridable Function Clone() As DrawingObject
        Return DirectCast(MemberwiseClone(), DrawingObject)
    End Function
End Class

Public Class Ellipse
    Inherits DrawingObject
End Class

Public Class Line
    Inherits DrawingObject
End Class

Public Class Label
    Inherits DrawingObject
End Class

Public Class Image
    Inherits DrawingObject
End Class

Public Class NGon
    Inherits DrawingObject
End Class

Public Class Rectangle
    Inherits DrawingObject
End Class

Public Class Barcode
    Inherits DrawingObject
End Class

Public Class Magstripe
    Inherits DrawingObject
End Class

''' <summary>A predefined shape (star, arrow, callout ...) of the toolbox.</summary>
Public Class Symbol
    Inherits DrawingObject
    Public Property SymbolType As SymbolType
End Class
