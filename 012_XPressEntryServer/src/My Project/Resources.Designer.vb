Option Strict On
Option Explicit On

Namespace My.Resources

    ' The images of the server window, read from Resources.resx (blank placeholders).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("XPressEntryServer.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetImage(ByVal sName As String) As Global.System.Drawing.Bitmap
            Dim bytes As Byte() = CType(ResourceManager.GetObject(sName), Byte())
            Return New Global.System.Drawing.Bitmap(New Global.System.IO.MemoryStream(bytes))
        End Function

        Friend ReadOnly Property _file() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("_file")
            End Get
        End Property

        Friend ReadOnly Property _help() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("_help")
            End Get
        End Property

        Friend ReadOnly Property _login() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("_login")
            End Get
        End Property

        Friend ReadOnly Property _tools() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("_tools")
            End Get
        End Property

        Friend ReadOnly Property _view() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("_view")
            End Get
        End Property

        Friend ReadOnly Property Emergency_Evac_50() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("Emergency_Evac_50")
            End Get
        End Property

        Friend ReadOnly Property Message50() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("Message50")
            End Get
        End Property

        Friend ReadOnly Property XPE_logo_50() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("XPE_logo_50")
            End Get
        End Property

        Friend ReadOnly Property small_blank_face() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("small_blank_face")
            End Get
        End Property
    End Module
End Namespace
