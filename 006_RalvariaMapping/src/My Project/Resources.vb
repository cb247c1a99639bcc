Namespace My.Resources

    ''' <summary>The map's images, embedded from Resources/ (Device_Location is a blank placeholder).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Friend ReadOnly Property Device_Location() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("Ralvaria.Mapping.Resources.Device_Location.png"))
            End Get
        End Property

    End Module

End Namespace
