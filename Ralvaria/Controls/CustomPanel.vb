Imports System.Windows.Forms

Namespace Ralvaria.Controls

    ''' <summary>The scrolling panel that holds a map's picture box (Ralvaria.Mapping keeps its scroll position when it redraws).</summary>
    Public Class CustomPanel
        Inherits Panel
    End Class

End Namespace
