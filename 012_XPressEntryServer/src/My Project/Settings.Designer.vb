Option Strict On
Option Explicit On

Namespace My

    ' The user settings of the server window (layout, activity filters, service connection), saved per user.
    <Global.System.Configuration.SettingsProvider(GetType(Global.System.Configuration.LocalFileSettingsProvider))>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property _ActivityHidden() As Boolean
            Get
                Return CType(Me("_ActivityHidden"), Boolean)
            End Get
            Set(value As Boolean)
                Me("_ActivityHidden") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property _display_filter_activity() As Integer
            Get
                Return CType(Me("_display_filter_activity"), Integer)
            End Get
            Set(value As Integer)
                Me("_display_filter_activity") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property _display_filtered_activity_images() As Boolean
            Get
                Return CType(Me("_display_filtered_activity_images"), Boolean)
            End Get
            Set(value As Boolean)
                Me("_display_filtered_activity_images") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property _display_hidden_activity_columns() As String
            Get
                Return CType(Me("_display_hidden_activity_columns"), String)
            End Get
            Set(value As String)
                Me("_display_hidden_activity_columns") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property _display_recent_activity_images() As Boolean
            Get
                Return CType(Me("_display_recent_activity_images"), Boolean)
            End Get
            Set(value As Boolean)
                Me("_display_recent_activity_images") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("200")>
        Public Property _filter_activity_max_records() As Integer
            Get
                Return CType(Me("_filter_activity_max_records"), Integer)
            End Get
            Set(value As Integer)
                Me("_filter_activity_max_records") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("-1")>
        Public Property _filter_activity_time_constant() As Integer
            Get
                Return CType(Me("_filter_activity_time_constant"), Integer)
            End Get
            Set(value As Integer)
                Me("_filter_activity_time_constant") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("768")>
        Public Property _frmMainHeight() As Integer
            Get
                Return CType(Me("_frmMainHeight"), Integer)
            End Get
            Set(value As Integer)
                Me("_frmMainHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property _frmMainLeft() As Integer
            Get
                Return CType(Me("_frmMainLeft"), Integer)
            End Get
            Set(value As Integer)
                Me("_frmMainLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property _frmMainTop() As Integer
            Get
                Return CType(Me("_frmMainTop"), Integer)
            End Get
            Set(value As Integer)
                Me("_frmMainTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1024")>
        Public Property _frmMainWidth() As Integer
            Get
                Return CType(Me("_frmMainWidth"), Integer)
            End Get
            Set(value As Integer)
                Me("_frmMainWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property _MenuIconsVisible() As Boolean
            Get
                Return CType(Me("_MenuIconsVisible"), Boolean)
            End Get
            Set(value As Boolean)
                Me("_MenuIconsVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("200")>
        Public Property _recent_activity_max_records() As Integer
            Get
                Return CType(Me("_recent_activity_max_records"), Integer)
            End Get
            Set(value As Integer)
                Me("_recent_activity_max_records") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("-1")>
        Public Property _recent_activity_time_constant() As Integer
            Get
                Return CType(Me("_recent_activity_time_constant"), Integer)
            End Get
            Set(value As Integer)
                Me("_recent_activity_time_constant") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("250")>
        Public Property _splitcontainer_1_splitterdistance() As Integer
            Get
                Return CType(Me("_splitcontainer_1_splitterdistance"), Integer)
            End Get
            Set(value As Integer)
                Me("_splitcontainer_1_splitterdistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("250")>
        Public Property _splitcontainer_2_splitterdistance() As Integer
            Get
                Return CType(Me("_splitcontainer_2_splitterdistance"), Integer)
            End Get
            Set(value As Integer)
                Me("_splitcontainer_2_splitterdistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property _ZonesDoorsHidden() As Boolean
            Get
                Return CType(Me("_ZonesDoorsHidden"), Boolean)
            End Get
            Set(value As Boolean)
                Me("_ZonesDoorsHidden") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property FirstTimeAppRun() As Boolean
            Get
                Return CType(Me("FirstTimeAppRun"), Boolean)
            End Get
            Set(value As Boolean)
                Me("FirstTimeAppRun") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("en-US")>
        Public Property SelectedAppCulture() As String
            Get
                Return CType(Me("SelectedAppCulture"), String)
            End Get
            Set(value As String)
                Me("SelectedAppCulture") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property SelectedMusteringGroup() As Integer
            Get
                Return CType(Me("SelectedMusteringGroup"), Integer)
            End Get
            Set(value As Integer)
                Me("SelectedMusteringGroup") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ServerLogEndDateEnabled() As Boolean
            Get
                Return CType(Me("ServerLogEndDateEnabled"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ServerLogEndDateEnabled") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ServerLogStartDateEnabled() As Boolean
            Get
                Return CType(Me("ServerLogStartDateEnabled"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ServerLogStartDateEnabled") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ServiceCertificateIdentity() As String
            Get
                Return CType(Me("ServiceCertificateIdentity"), String)
            End Get
            Set(value As String)
                Me("ServiceCertificateIdentity") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SettingsUpdated() As Boolean
            Get
                Return CType(Me("SettingsUpdated"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SettingsUpdated") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("localhost")>
        Public Property SynchronizerMachineName() As String
            Get
                Return CType(Me("SynchronizerMachineName"), String)
            End Get
            Set(value As String)
                Me("SynchronizerMachineName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property SynchronizerMethod() As Integer
            Get
                Return CType(Me("SynchronizerMethod"), Integer)
            End Get
            Set(value As Integer)
                Me("SynchronizerMethod") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ValidateServiceCertificate() As Boolean
            Get
                Return CType(Me("ValidateServiceCertificate"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ValidateServiceCertificate") = value
            End Set
        End Property

    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.XPressEntryServer.My.MySettings
            Get
                Return Global.XPressEntryServer.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
