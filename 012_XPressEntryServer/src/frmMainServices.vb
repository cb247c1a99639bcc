Partial Public Class frmMain

    ''' <summary>
    ''' What the services that the start-up started in this process do shows in the window: the
    ''' activities, zone changes and log entries of their RFID readers and their data managers' syncs.
    ''' </summary>
    Private Sub JoinLocalServices()
        If g_cXPEServiceHost Is Nothing Then Return
        AddHandler g_cXPEServiceHost.RFID.LogDownloaded, AddressOf ActivityCreatedHandler
        AddHandler g_cXPEServiceHost.RFID.UserLastZoneChanged, AddressOf UserZoneChangedHandler
        AddHandler g_cXPEServiceHost.RFID.ServerLogEvent, AddressOf ServerLogActivity
        AddHandler g_cXPEServiceHost.SyncStatusChanged, AddressOf SyncStatusChanged
    End Sub

    ''' <summary>The services that the start-up started on this machine stop with the window.</summary>
    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        StopXPEServices()
    End Sub

End Class
