Imports System.Configuration
Imports System.Drawing

Namespace My

    ''' <summary>The images that the activity grids show; the pictures themselves are not part of the code base, so they are blank.</summary>
    Friend Module Resources
        Friend ReadOnly Property blank_face As Bitmap
            Get
                Return New Bitmap(100, 100)
            End Get
        End Property

        Friend ReadOnly Property small_blank_face As Bitmap
            Get
                Return New Bitmap(50, 50)
            End Get
        End Property
    End Module

    ''' <summary>The user's settings of the program (user.config).</summary>
    Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>The culture of the user interface, e.g. "de-DE"; empty for the system's.</summary>
        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property SelectedAppCulture As String
            Get
                Return CStr(Me("SelectedAppCulture"))
            End Get
            Set(value As String)
                Me("SelectedAppCulture") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace
