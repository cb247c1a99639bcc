Namespace Ralvaria.Alerts

    Public Module modAlerts

        ''' <summary>Where an alert comes from. Both naming schemes of the callers share the values: RFID alerts are desktop alerts, muster alerts handheld ones.</summary>
        Public Enum ALERT_SOURCE_TYPES
            altHandheld = 0
            MUSTER = 0
            altDesktop = 1
            system = 1
            ACTIVITY_RDR = 1
            RFID = 1
            RFID_ALERT = 1
            altDataManager = 2
            DATA_MANAGER = 2
            altPanic = 3
            PANIC = 3
            PANIC_ALERT = 3
        End Enum

        ''' <summary>Stores a new, unacknowledged alert in table alerts; False when that fails.</summary>
        Public Function AddNewAlert(sName As String, sDescription As String, sSource As String, iSourceType As ALERT_SOURCE_TYPES, Optional bAcknowledged As Boolean = False, Optional iUserID As Integer = -1) As Boolean
            Dim sErr As String = ""
            Dim dtNow = DatabaseSync.modDatabase.UtcNowForDBInsert()
            Return DatabaseSync.modDatabase.InsertRecord(
                New List(Of String) From {"name", "description", "alert_source", "alert_source_type", "acknowledged_flags", "timestamp", "created_at", "updated_at"},
                New List(Of Object) From {sName, sDescription, sSource, CInt(iSourceType), If(bAcknowledged, 1, 0), dtNow, dtNow, dtNow},
                "alerts", DatabaseSync.modDatabase.g_sConn, 0, Nothing, Nothing, sErr)
        End Function

        ''' <summary>How a user is told of alerts.</summary>
        Public Enum ALERT_NOTIFICATIONS
            atNone = 0
            atEmailOnly = 1
            atSmsOnly = 2
            atPopupOnly = 3
            atEmailAndPopUpAlerts = 4
            atSMSAndPopUpAlerts = 5
            atAllAlerts = 6
            atPanic = 7
        End Enum

    End Module

End Namespace
