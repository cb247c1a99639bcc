Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports CommonServiceLocator
Imports GalaSoft.MvvmLight.Ioc
Imports System.Windows.Media.Imaging
Imports XPressBadge.Common

''' <summary>
''' This class contains references to all the view models in the
''' application and offers an entry point for the bindings in the 
''' views.
''' </summary>
Public Class ViewModelLocator
    Shared Sub New()

        ' Points CommonServiceLocator at the same SimpleIoc container filled below. Because this
        ' runs in the shared constructor, it happens before the first use of any member of this
        ' class.
        ServiceLocator.SetLocatorProvider(Function() SimpleIoc.Default)


        ' This ViewModelLocator is registered as a StaticResource for WPF usage in App.xaml 
        ' and can be used by WPF data bindings with command syntax like the following:
        ' {Binding Source={StaticResource ViewModelLocator}, Path=...}

        If ViewModelBase.IsInDesignModeStatic Then
            ' Register any other design instances that are useful at design time
        End If

        ' SimpleIoc registrations are lazy. Each type is created on the first GetInstance, and
        ' that same instance is returned on every later call.
        SimpleIoc.Default.Register(Of IEnvironmentService, EnvironmentService)()

        SimpleIoc.Default.Register(Of ICamCaptureService(Of BitmapSource), WpfCap.CapPlayer)()

        SimpleIoc.Default.Register(Of NewDrawingWindowVM)()

        SimpleIoc.Default.Register(Of MainWindowVM)()

        ' Register here any other services not provided by the MainVM that may be needed by
        ' each ViewModel instantiated in the ViewModelLocator.

    End Sub

    ''' <summary>
    ''' Gets the Main property.
    ''' <para>SimpleIoC(Of MainWindowVM) contains the main MainWindowVM object.</para>
    ''' </summary>
    Public Shared ReadOnly Property Main As MainWindowVM
        Get
            Return SimpleIoc.Default.GetInstance(Of MainWindowVM)()
        End Get
    End Property
    Public Shared ReadOnly Property DlgService As IDialogService
        Get
            ' Precondition: IDialogService must be registered in SimpleIoc.Default before this is
            ' read, because the shared constructor does not register it.
            Return SimpleIoc.Default.GetInstance(Of IDialogService)()
        End Get
    End Property
    ''' <summary>
    ''' Resolves to WpfCap.CapPlayer, registered above.
    ''' </summary>
    Public Shared ReadOnly Property CamCaptureService As ICamCaptureService(Of BitmapSource)
        Get
            Return SimpleIoc.Default.GetInstance(Of ICamCaptureService(Of BitmapSource))()
        End Get
    End Property

    Public Shared ReadOnly Property Environment As IEnvironmentService
        Get
            Return SimpleIoc.Default.GetInstance(Of IEnvironmentService)()
        End Get
    End Property

    ''' <summary>
    ''' Gets the NewDrawing property.
    ''' </summary>
    Public Shared ReadOnly Property NewDrawing As NewDrawingWindowVM
        Get
            Return SimpleIoc.Default.GetInstance(Of NewDrawingWindowVM)()
        End Get
    End Property


    Public Shared Sub Cleanup()
    End Sub

End Class
