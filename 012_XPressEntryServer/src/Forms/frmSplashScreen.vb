''' <summary>
''' The splash window shown while the server starts: a status line and a progress line.
''' </summary>
Public Class frmSplashScreen
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTitle As Label
    Friend WithEvents lblStatus As Label
    Friend WithEvents lblProgress As Label
    Friend WithEvents tmrClose As Timer

    Public Sub New()
        lblTitle = New Label With {.Dock = DockStyle.Top, .Height = 60, .TextAlign = ContentAlignment.MiddleCenter, .Text = "XPressEntry", .Font = New Font("Arial", 20)}
        lblStatus = New Label With {.Dock = DockStyle.Top, .Height = 30, .TextAlign = ContentAlignment.MiddleCenter}
        lblProgress = New Label With {.Dock = DockStyle.Top, .Height = 30, .TextAlign = ContentAlignment.MiddleCenter}
        tmrClose = New Timer
        Controls.AddRange(New Control() {lblProgress, lblStatus, lblTitle})
        ClientSize = New Size(420, 140)
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
    End Sub

    ''' <summary>
    ''' Shows sStatus as the current start-up step.
    ''' </summary>
    Public Sub UpdateSplashStatus(ByVal sStatus As String)
        lblStatus.Text = sStatus
        lblStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Clears the progress line, once the steps that report progress are over.
    ''' </summary>
    Public Sub UpdateSplashStatic()
        lblProgress.Text = ""
        lblProgress.Refresh()
    End Sub

    ''' <summary>
    ''' Closes the splash after iDelayMs milliseconds.
    ''' </summary>
    Public Sub CloseSplash(ByVal iDelayMs As Integer)
        tmrClose.Interval = Math.Max(iDelayMs, 1)
        tmrClose.Start()
    End Sub

    Private Sub tmrClose_Tick(sender As Object, e As EventArgs) Handles tmrClose.Tick
        tmrClose.Stop()
        Close()
    End Sub
End Class
