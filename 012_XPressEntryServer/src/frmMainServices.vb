Partial Public Class frmMain

    ''' <summary>The services that the start-up started on this machine stop with the window.</summary>
    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        StopXPEServices()
    End Sub

End Class
