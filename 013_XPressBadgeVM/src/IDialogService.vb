' Defines the contract for user-facing dialogs: file pickers that return the chosen paths, message
' and question boxes that return the clicked button, a text prompt, and the product and company
' names used as captions.
Imports System.Windows

Public Interface IDialogService
    ReadOnly Property ProductName As String
    ReadOnly Property CompanyName As String
    ''' <summary>
    ''' Visual Basic takes optional defaults from the declaration the call goes through, so these
    ''' defaults apply to calls made via the interface.
    ''' </summary>
    Function ShowSave(filter As String, Optional initDir As String = "", Optional title As String = "", Optional fileName As String = "") As String
    Function ShowOpen(filter As String, Optional initDir As String = "", Optional title As String = "") As String
    Function ShowOpenMulti(filter As String, Optional initDir As String = "", Optional title As String = "") As String()
    Function ShowMessage(msg As String, Optional isError As Boolean = True, Optional buttons As MessageBoxButton = MessageBoxButton.OK) As MessageBoxResult
    Function AskQuestion(msg As String, Optional buttons As MessageBoxButton = MessageBoxButton.YesNo) As MessageBoxResult
    Function PromptInput(prompt As String, title As String) As String
End Interface
