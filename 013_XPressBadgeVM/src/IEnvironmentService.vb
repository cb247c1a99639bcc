''' <summary>
''' Abstracts access to the command-line arguments as a sequence of strings.
''' </summary>
Public Interface IEnvironmentService
    Function GetCommandLineArguments() As IEnumerable(Of String)
End Interface
