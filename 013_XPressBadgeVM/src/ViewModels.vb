Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging

''' <summary>A docked pane of the designer's window.</summary>
Public Class PaneVM
    Inherits ViewModelBase

    Private _Title As String
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            [Set]("Title", _Title, value)
        End Set
    End Property

    Private _ContentId As String
    Public Property ContentId As String
        Get
            Return _ContentId
        End Get
        Set(value As String)
            [Set]("ContentId", _ContentId, value)
        End Set
    End Property
End Class

''' <summary>An open badge drawing.</summary>
Public Class DrawingVM
    Inherits ViewModelBase
End Class

''' <summary>The designer's main window: the drawing being worked on.</summary>
Public Class MainWindowVM
    Inherits ViewModelBase

    Private _ActiveDrawing As DrawingVM
    Public Property ActiveDrawing As DrawingVM
        Get
            Return _ActiveDrawing
        End Get
        Set(value As DrawingVM)
            [Set]("ActiveDrawing", _ActiveDrawing, value)
        End Set
    End Property
End Class

''' <summary>The dialog that starts a new drawing.</summary>
Public Class NewDrawingWindowVM
    Inherits ViewModelBase
End Class

''' <summary>A message of the designer (Messenger.Default): what happened, and what it happened to.</summary>
Public Class ApplicationMessage(Of T)
    Inherits GenericMessage(Of T)

    Public Property Message As ApplicationMessageType

    Public Sub New(message As ApplicationMessageType, content As T)
        MyBase.New(content)
        Me.Message = message
    End Sub
End Class

''' <summary>The program's command line.</summary>
Public Class EnvironmentService
    Implements IEnvironmentService

    Public Function GetCommandLineArguments() As IEnumerable(Of String) Implements IEnvironmentService.GetCommandLineArguments
        Return System.Environment.GetCommandLineArgs()
    End Function
End Class
