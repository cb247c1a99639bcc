' Wraps WPF file dialogs and message boxes behind IDialogService so callers get plain paths and
' button results. One open dialog and one save dialog are held in shared fields and reused, so all
' instances share them. Settings a call does not reset, such as InitialDirectory, carry over from
' the previous call. Titles and captions default to the product name, read once from the executing
' assembly's attributes with a fixed fallback. A cancelled dialog yields an empty string or an
' empty array rather than Nothing.
Imports Microsoft.Win32
Imports System.Windows
Imports System.IO
Imports System.Reflection

Public Class DialogService : Implements IDialogService

    Public Const FILTER_LAYOUT_FILES As String = "Layout (*.xml)|*.xml"
    Public Const FILTER_BADGE_FILES_ALL_FILES As String = "XPressBadge Drawings (*.badge)|*.badge|XPressBadge Drawings (*.bdz)|*.bdz|XML (*.xml)|*.xml|All Files (*.*)|*.*"
    Public Const FILTER_IMAGE_FILES_ALL_FILES As String = "Image Files (*.bmp, *.jpg, *.png, *.gif)|*.bmp;*.jpg;*.png;*.gif|All Files (*.*)|*.*"
    Public Const FILTER_SQLITE_FILES_ALL_FILES As String = "SQLite database files (*.db3)|*.db3|All Files (*.*)|*.*"
    Public Const FILTER_FLAT_DATA_FILES_ALL_FILES As String = "Flat database files (*.csv, *.txt)|*.csv;*.txt|All Files (*.*)|*.*"

    ''' <summary>
    ''' ShowOpen and ShowOpenMulti both set Multiselect on this shared dialog, so neither inherits
    ''' the other's mode.
    ''' </summary>
    Private Shared dlgOpen As New OpenFileDialog
    Private Shared dlgSave As New SaveFileDialog

    ''' <summary>
    ''' An empty string means the name has not been looked up yet; the properties fill these fields
    ''' on first read.
    ''' </summary>
    Private Shared mProductName As String = ""
    Private Shared mCompanyName As String = ""
    Public ReadOnly Property ProductName As String Implements IDialogService.ProductName
        Get
            ' The If operator substitutes the fixed name when the attribute's Product value is
            ' Nothing.
            If mProductName = "" Then mProductName = If(GetAssemblyAttribute(Of AssemblyProductAttribute)(Function(a) a.Product), "XPressBadge")
            Return mProductName
        End Get
    End Property
    Public ReadOnly Property CompanyName As String Implements IDialogService.CompanyName
        Get
            If mCompanyName = "" Then mCompanyName = If(GetAssemblyAttribute(Of AssemblyCompanyAttribute)(Function(a) a.Company), "Ralvaria")
            Return mCompanyName
        End Get
    End Property

    Public Function ShowSave(filter As String, Optional initDir As String = "", Optional title As String = "", Optional fileName As String = "") As String Implements IDialogService.ShowSave
        If Not String.IsNullOrEmpty(title) Then
            dlgSave.Title = title
        Else
            dlgSave.Title = ProductName
        End If
        dlgSave.Filter = filter
        ' FilterIndex is one-based and follows the order in FILTER_BADGE_FILES_ALL_FILES. For
        ' example, "card.bdz" selects entry 2, while an empty name or an unknown extension selects
        ' entry 1.
        Select Case Path.GetExtension(fileName).ToLower
            Case ".badge"
                dlgSave.FilterIndex = 1
            Case ".bdz"
                dlgSave.FilterIndex = 2
            Case ".xml"
                dlgSave.FilterIndex = 3
            Case Else
                dlgSave.FilterIndex = 1
        End Select
        ' The name is cleared explicitly so a name from an earlier save is not offered again.
        If Not String.IsNullOrEmpty(fileName) Then
            dlgSave.FileName = fileName
        Else
            dlgSave.FileName = ""
        End If
        ' When initDir is empty, the directory from the previous call on the shared dialog is
        ' kept.
        If Not String.IsNullOrEmpty(initDir) Then
            dlgSave.InitialDirectory = initDir
        End If

        ' ShowDialog returns a nullable Boolean, and Visual Basic treats a Nothing result as False
        ' here.
        If dlgSave.ShowDialog Then
            Return dlgSave.FileName
        Else
            Return ""
        End If
    End Function

    Public Function ShowOpen(filter As String, Optional initDir As String = "", Optional title As String = "") As String Implements IDialogService.ShowOpen
        If Not String.IsNullOrEmpty(title) Then
            dlgOpen.Title = title
        Else
            dlgOpen.Title = ProductName
        End If
        dlgOpen.Multiselect = False
        dlgOpen.Filter = filter
        If Not String.IsNullOrEmpty(initDir) Then
            dlgOpen.InitialDirectory = initDir
        End If

        If dlgOpen.ShowDialog Then
            Return dlgOpen.FileName
        Else
            Return ""
        End If
    End Function

    Public Function ShowOpenMulti(filter As String, Optional initDir As String = "", Optional title As String = "") As String() Implements IDialogService.ShowOpenMulti
        If Not String.IsNullOrEmpty(title) Then
            dlgOpen.Title = title
        Else
            dlgOpen.Title = ProductName
        End If
        dlgOpen.Multiselect = True
        dlgOpen.Filter = filter
        If Not String.IsNullOrEmpty(initDir) Then
            dlgOpen.InitialDirectory = initDir
        End If

        If dlgOpen.ShowDialog Then
            Return dlgOpen.FileNames
        Else
            ' An empty array, not Nothing, lets callers loop over the result without a null check.
            Return {}
        End If
    End Function

    Public Function ShowMessage(msg As String, Optional isError As Boolean = True, Optional buttons As MessageBoxButton = MessageBoxButton.OK) As MessageBoxResult Implements IDialogService.ShowMessage
        ' isError picks between the error icon and the information icon, and the caption is always
        ' the product name.
        Return MessageBox.Show(msg, ProductName, buttons, If(isError, MessageBoxImage.Error, MessageBoxImage.Information))
    End Function

    Public Function AskQuestion(msg As String, Optional buttons As MessageBoxButton = MessageBoxButton.YesNo) As MessageBoxResult Implements IDialogService.AskQuestion
        Return MessageBox.Show(msg, ProductName, buttons, MessageBoxImage.Question)
    End Function

    Public Function PromptInput(prompt As String, title As String) As String Implements IDialogService.PromptInput
        ' The Visual Basic InputBox returns an empty string when the user cancels.
        Return InputBox(prompt, title)
    End Function

    ''' <summary>
    ''' Looks up attribute T on the executing assembly and passes it to the selector, which picks
    ''' the string to return.
    ''' </summary>
    Public Function GetAssemblyAttribute(Of T As Attribute)(value As Func(Of T, String)) As String
        Dim attr As T = Attribute.GetCustomAttribute(
            System.Reflection.Assembly.GetExecutingAssembly(), GetType(T)
        )
        Return value(attr)
    End Function

End Class
