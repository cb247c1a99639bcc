Imports System.Globalization
Imports System.Windows.Forms

Namespace Ralvaria.Forms

    ''' <summary>The programs' window base: ApplyRTL lays the form out right to left when the user-interface culture reads that way.</summary>
    Public Class frmRTLBase
        Inherits Form

        Protected Sub ApplyRTL()
            If CultureInfo.CurrentUICulture.TextInfo.IsRightToLeft Then
                RightToLeft = RightToLeft.Yes
                RightToLeftLayout = True
            End If
        End Sub
    End Class

End Namespace
