''' <summary>
''' Contract that reads the file at a path and returns a DrawingVM.
''' </summary>
Public Interface IFileImporter

    Function Import(path As String) As DrawingVM

End Interface
