Namespace DataManagerBase

    ''' <summary>The custom-field mapping area of a data manager's settings dialog; the dialogs only place it.</summary>
    Public Class ctlCustomFields
        Inherits Windows.Forms.UserControl
    End Class

End Namespace
