Namespace XPressBadge.Common

    ''' <summary>A camera capture of the badge designer that gives frames of type T (the locator registers one for BitmapSource).</summary>
    Public Interface ICamCaptureService(Of T)
    End Interface

End Namespace
