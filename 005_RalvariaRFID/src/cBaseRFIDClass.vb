' Serves as the base for RFID reader classes. It tracks which tags are currently in the field,
' relays scan, relay, message and connection events to listeners, and holds the connection
' settings that subclasses read. InitializeBaseClass must run first: it creates the tag dictionary
' and starts a background thread that drops tags not seen for m_iSecondsToKeepTagsInField seconds.
' Until then, RaiseTagsScanned only forwards the event and GetTagsInField returns an empty list.
' Error messages raise an alert at once, but a connection failure becomes an alert only if no
' reconnect arrives within WaitToSendAlertMS, using a one-shot timer guarded by m_oAlertTimerLock.
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.Threading
Imports Ralvaria.Alerts
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Utilities.Extensions
Imports System.Timers

Public Class cBaseRFIDClass
    ''' <summary>
    ''' Keyed by tag number; stays Nothing until InitializeBaseClass, and every reader of it checks
    ''' for that.
    ''' </summary>
    Private m_cdTagsInField As ConcurrentDictionary(Of String, RFIDTagWithCount) = Nothing
    Private m_tClearTags As Timers.Timer = Nothing
    ''' <summary>
    ''' Seconds a tag may go unseen before the pruning loop removes it; read under
    ''' m_oSecondsToKeepTagsInFieldLock.
    ''' </summary>
    Private m_iSecondsToKeepTagsInField As Integer = 15
    Private m_oSecondsToKeepTagsInFieldLock As New Object
    Public Sub InitializeBaseClass()
        m_cdTagsInField = New ConcurrentDictionary(Of String, RFIDTagWithCount)

        ' A background thread does not keep the process alive; the loop itself ends only when
        ' m_bAbortThread is True.
        Dim thRemoveTagsInFieldLoop As New Thread(AddressOf RemoveTagsInFieldLoop)
        thRemoveTagsInFieldLoop.IsBackground = True
        thRemoveTagsInFieldLoop.Start()
    End Sub

#Region "RelayActuated Event"
    ''' <summary>
    ''' Raised with the outcome of switching a relay port on or off, with the error text when
    ''' bSuccess is False.
    ''' </summary>
    Public Event RelayActuated(iRFIDReaderID As Integer, bSuccess As Boolean, bOn As Boolean, ByVal iPort As Integer, ByVal sErr As String)
    Public Sub RaiseRelayActuated(ByVal iRFIDReaderID As Integer, ByVal bSuccess As Boolean, ByVal bOn As Boolean, ByVal iPort As Integer, ByVal sErr As String)
        RaiseEvent RelayActuated(iRFIDReaderID, bSuccess, bOn, iPort, sErr)
    End Sub
#End Region

#Region "Tag Scanned Event"
    Public Event TagsScanned(lTags As List(Of clsRFIDTag), iRFIDID As Integer)
    ''' <summary>
    ''' Merges each scanned tag into the in-field dictionary, then forwards the untouched list to
    ''' listeners with this reader's LocalId. A repeat sighting bumps the count and widens the
    ''' first/last-seen window. For example, a stored entry with count 3 last seen at 10:00:05,
    ''' rescanned with a 10:00:08 timestamp, becomes count 4 last seen 10:00:08, with first-seen
    ''' unchanged.
    ''' </summary>
    Public Sub RaiseTagsScanned(lTags As List(Of clsRFIDTag))
        If m_cdTagsInField IsNot Nothing Then
            For Each tag In lTags
                Dim tagInfo = New RFIDTagWithCount(tag.TagNo, tag.TimeStamp)
                Dim tagCount As RFIDTagWithCount = Nothing
                If m_cdTagsInField.TryGetValue(tagInfo.sTagNo, tagCount) Then
                    tagCount.iTimesSeenCount += 1
                    If tagCount.FirstSeenTimeStamp > tagInfo.FirstSeenTimeStamp Then
                        tagCount.FirstSeenTimeStamp = tagInfo.FirstSeenTimeStamp
                    End If

                    If tagCount.LastSeenTimeStamp < tagInfo.LastSeenTimeStamp Then
                        tagCount.LastSeenTimeStamp = tagInfo.LastSeenTimeStamp
                    End If
                    ' Writing the entry back keeps the update correct even when TryGetValue hands
                    ' out a copy rather than the stored instance.
                    m_cdTagsInField(tagCount.sTagNo) = tagCount
                Else
                    m_cdTagsInField(tagInfo.sTagNo) = tagInfo
                End If
            Next
        End If
        ' Raised even when the dictionary was never initialized.
        RaiseEvent TagsScanned(lTags, m_iID)
    End Sub

    ''' <summary>
    ''' Runs on the background thread started by InitializeBaseClass, making a pass about every half
    ''' second. The retention period is re-read each pass, so a change to it takes effect on the
    ''' next pass.
    ''' </summary>
    Private Sub RemoveTagsInFieldLoop()
        Dim iSeconds = 15
        Do
            Try
                SyncLock m_oSecondsToKeepTagsInFieldLock
                    iSeconds = m_iSecondsToKeepTagsInField
                End SyncLock
                ' Keys are collected first and removed in a second pass, so the dictionary is not
                ' modified while it is being enumerated.
                Dim lTagsToDelete As New List(Of String)
                Dim dtCurrentTime = Now()
                For Each tag In m_cdTagsInField
                    ' With iSeconds 15 and the time now 10:00:30, the cutoff is 10:00:15: a tag
                    ' last seen at 10:00:14 is marked, one seen at 10:00:16 is kept.
                    If tag.Value.LastSeenTimeStamp < dtCurrentTime.AddSeconds(-iSeconds) Then
                        'Remove it
                        lTagsToDelete.Add(tag.Key)
                    End If
                Next

                For Each sTag In lTagsToDelete
                    If m_cdTagsInField.ContainsKey(sTag) Then
                        Dim rfidTag = m_cdTagsInField(sTag)
                        ' Re-checks against the same cutoff because a scan may have refreshed the
                        ' tag since the first pass; a refreshed tag stays.
                        If rfidTag.LastSeenTimeStamp < dtCurrentTime.AddSeconds(-iSeconds) Then
                            m_cdTagsInField.TryRemove(sTag, rfidTag)
                        End If
                    End If
                Next
                Thread.Sleep(500)
                ' The abort flag is checked only after the sleep, so stopping can take up to about
                ' half a second.
                If m_bAbortThread Then
                    Exit Do
                End If
            Catch ex As Exception
                ' Goes out as an ERR message, which also raises an RFIDAlert, and the loop carries
                ' on.
                RaiseRFIDMessage(LOG_TYPE.ERR, "Error Removing tag from Tags in Field Loop: " & ex.Message)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Returns a new list of the current entries; it is empty before InitializeBaseClass or when no
    ''' tags are in the field.
    ''' </summary>
    Public Function GetTagsInField() As List(Of RFIDTagWithCount)
        Dim lTags As New List(Of RFIDTagWithCount)
        If m_cdTagsInField IsNot Nothing Then
            If m_cdTagsInField.Count > 0 Then
                For Each tag In m_cdTagsInField
                    lTags.Add(tag.Value)
                Next
            End If
        End If
        Return lTags
    End Function
#End Region

#Region "Generic Message Event"
    Public Event RFIDMessage(lt As LOG_TYPE, sMsg As String, sIPAndPort As String, iRFIDType As Integer, iReaderID As Integer)
    Public Event RFIDAlert(ByVal sName As String, sDescription As String, sSource As String, iSourceType As modAlerts.ALERT_SOURCE_TYPES, bAcknowledged As Boolean, iUserId As Integer)

    ''' <summary>
    ''' The source text is "Com n" when m_iConnectionType is 1, otherwise IP address and TCP port
    ''' joined by a colon. For example, COM port 3 gives "Com 3".
    ''' </summary>
    Public Sub RaiseRFIDMessage(lt As LOG_TYPE, sMsg As String)
        Dim sIPAndPort = ""
        If m_iConnectionType = 1 Then 'This is a com RFID
            sIPAndPort = "Com " & m_iComPort
            RaiseEvent RFIDMessage(lt, sMsg, "Com " & m_iComPort, m_iRFIDType, m_iID)
        Else
            sIPAndPort = m_sIPAddress & ":" & m_iTCPPort
            RaiseEvent RFIDMessage(lt, sMsg, m_sIPAddress & ":" & m_iTCPPort, m_iRFIDType, m_iID)
        End If

        ' ERR messages raise an alert immediately, unlike connection failures, which wait for the
        ' alert timer.
        If lt = LOG_TYPE.ERR Then
            RaiseEvent RFIDAlert("RFID Error", sMsg + " IP = " + sIPAndPort, modRFIDHelpers.GetReaderTypeName(m_iRFIDType) + " IP = " + sIPAndPort, modAlerts.ALERT_SOURCE_TYPES.RFID, False, -1)
        End If

    End Sub
#End Region

    Public Event NotifyRFIDManager(iConnection As Integer, iLocalId As Integer)
    Public Event ConnectionEstablished(iConnection As Integer, localId As Integer)
    ''' <summary>
    ''' Snapshot of a failed connection, passed as state to the alert timer so the alert carries the
    ''' message and source captured when the failure happened.
    ''' </summary>
    Private Class ConnectionAttempt
        Public lt As LOG_TYPE
        Public sMessage As String
        Public sIPAndPort As String
        Public bConnected As Boolean
        Public dt As DateTime
    End Class

    Private m_AlertTimer As Threading.Timer = Nothing
    Private m_oAlertTimerLock As New Object
    ''' <summary>
    ''' iConnection 0 means the connection failed and 1 means it was re-established; any other value
    ''' only raises ConnectionEstablished and NotifyRFIDManager. Those two events are raised first
    ''' in every case.
    ''' </summary>
    Public Sub RaiseConnectionEstablished(iConnection As Integer, localId As Integer, Optional sExtendedMsg As String = "")
        RaiseEvent ConnectionEstablished(iConnection, localId)
        RaiseEvent NotifyRFIDManager(iConnection, localId)
        Dim sIPAndPort = ""
        If m_iConnectionType = 1 Then
            sIPAndPort = "Com " & m_iComPort
        Else
            sIPAndPort = m_sIPAddress & ":" & m_iTCPPort
        End If
        If iConnection = 0 Then
            Dim sDescription As String = "Failed to connect to Reader: Reader is offline " & IIf(sExtendedMsg = "", "", vbCrLf + sExtendedMsg)
            RaiseEvent RFIDMessage(LOG_TYPE.ERR, sDescription, sIPAndPort, m_iRFIDType, m_iID)

            ' While a timer is pending, further failures do not restart it, so the alert fires
            ' WaitToSendAlertMS after the first failure of an outage rather than the latest one.
            If m_AlertTimer Is Nothing Then
                ' If the reader stays offline until the timer fires, an alert is raised
                Dim atempt = New ConnectionAttempt With {.bConnected = False, .dt = Date.Now, .lt = LOG_TYPE.ERR, .sIPAndPort = sIPAndPort, .sMessage = sDescription}
                SyncLock m_oAlertTimerLock
                    ' A due time of m_iWaitToSendAlertMS with an Infinite period makes the timer
                    ' fire once; at the default of 45000 that is 45 seconds.
                    m_AlertTimer = New Threading.Timer(AddressOf addAlert, atempt, m_iWaitToSendAlertMS, Timeout.Infinite)
                End SyncLock
            End If

        ElseIf iConnection = 1 Then
            RaiseEvent RFIDMessage(LOG_TYPE.INFO, "Connection Re-established: Reader is back online " & IIf(sExtendedMsg = "", "", vbCrLf + sExtendedMsg), sIPAndPort, m_iRFIDType, m_iID)

            ' A reconnect before the timer fires disposes it, so no alert is raised for a short
            ' outage.
            SyncLock m_oAlertTimerLock
                If m_AlertTimer IsNot Nothing Then
                    m_AlertTimer.Dispose()
                    m_AlertTimer = Nothing
                End If
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Timer callback, run on a thread-pool thread. It clears m_AlertTimer under the lock before
    ''' raising the alert, so the next failure can arm a new timer.
    ''' </summary>
    Private Sub addAlert(o As Object)
        SyncLock m_oAlertTimerLock
            If m_AlertTimer IsNot Nothing Then
                m_AlertTimer.Dispose()
                m_AlertTimer = Nothing
            End If
        End SyncLock
        Dim attempt = CType(o, ConnectionAttempt)
        RaiseEvent RFIDAlert("RFID Error", attempt.sMessage + " IP = " + attempt.sIPAndPort, modRFIDHelpers.GetReaderTypeName(m_iRFIDType) + " IP = " + attempt.sIPAndPort, modAlerts.ALERT_SOURCE_TYPES.RFID, False, -1) ' Not raised in first attempt at connect so reader must have gone offline.
    End Sub

    Protected m_sErr As String = ""
    Protected m_iID As Integer = -1
    Protected m_sIPAddress As String
    Protected m_iTCPPort As Integer
    Protected m_bConnected As Boolean
    Protected m_bDisconnect As Boolean
    ''' <summary>
    ''' RemoveTagsInFieldLoop exits once this is True; nothing in this class sets it.
    ''' </summary>
    Protected m_bAbortThread As Boolean = False
    Protected m_bPaired As Boolean
    Protected m_lRFIDAntenna As List(Of modRFIDHelpers.RFIDAntenna)
    Protected m_sPassword As String
    Protected m_sUserName As String
    Protected m_iRFIDType As Integer
    Protected m_bSingleTagMode As Boolean = False
    Protected m_iTagCollectionIntervalMS As Integer = 1
    ''' <summary>
    ''' A value of 1 selects the COM port and any other value selects IP address and TCP port when
    ''' building message and alert sources.
    ''' </summary>
    Protected m_iConnectionType As Integer = 0
    Protected m_iComPort As Integer
    Protected m_iBaudRate As Integer = 115200
    Protected m_bSettingsChanged As Boolean = False
    ''' <summary>
    ''' Milliseconds a failed connection must stay unrecovered before RaiseConnectionEstablished's
    ''' timer raises an alert.
    ''' </summary>
    Protected m_iWaitToSendAlertMS As Integer = 45000

    Protected m_htGroupedActivity As New Hashtable()
    Protected m_htGroupedActivityLock As New Object

    ''' <summary>
    ''' Only sets m_bSettingsChanged; nothing in this class reads or clears it.
    ''' </summary>
    Public Sub NotifyReaderToUpdate()
        m_bSettingsChanged = True
    End Sub

    Public Property BaudRate As Integer
        Get
            Return m_iBaudRate
        End Get
        Set(value As Integer)
            m_iBaudRate = value
        End Set
    End Property

    Public Property ComPort As Integer
        Get
            Return m_iComPort
        End Get
        Set(value As Integer)
            m_iComPort = value
        End Set
    End Property

    Public Property ConnectionType As Integer
        Get
            Return m_iConnectionType
        End Get
        Set(value As Integer)
            m_iConnectionType = value
        End Set
    End Property

    Public ReadOnly Property Connected As Boolean
        Get
            Return m_bConnected
        End Get
    End Property

    Public ReadOnly Property Disconnect As Boolean
        Get
            Return m_bDisconnect
        End Get
    End Property

    Public Property LocalId As Integer
        Get
            Return m_iID
        End Get
        Set(value As Integer)
            m_iID = value
        End Set
    End Property

    Public Property AntennaInfo As List(Of modRFIDHelpers.RFIDAntenna)
        Get
            Return m_lRFIDAntenna
        End Get
        Set(value As List(Of modRFIDHelpers.RFIDAntenna))
            m_lRFIDAntenna = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as an Integer and cast to and from the enum on each access.
    ''' </summary>
    Public Property RFIDType As modRFIDHelpers.RFID_READER_TYPES
        Get
            Return CType(m_iRFIDType, modRFIDHelpers.RFID_READER_TYPES)
        End Get
        Set(value As modRFIDHelpers.RFID_READER_TYPES)
            m_iRFIDType = CInt(value)
        End Set
    End Property

    Public Overridable Property IPAddress As String
        Get
            Return m_sIPAddress
        End Get
        Set(value As String)
            m_sIPAddress = value
        End Set
    End Property

    Public Overridable Property TCPPort As Integer
        Get
            Return m_iTCPPort
        End Get
        Set(value As Integer)
            m_iTCPPort = value
        End Set
    End Property

    Public Overridable Property Password As String
        Get
            Return m_sPassword
        End Get
        Set(value As String)
            m_sPassword = value
        End Set
    End Property

    Public Overridable Property UserName As String
        Get
            Return m_sUserName
        End Get
        Set(value As String)
            m_sUserName = value
        End Set
    End Property

    Public Property SingleTagMode As Boolean
        Get
            Return m_bSingleTagMode
        End Get
        Set(value As Boolean)
            m_bSingleTagMode = value
        End Set
    End Property

    Public Property TagCollectionIntervalMS As Integer
        Get
            Return m_iTagCollectionIntervalMS
        End Get
        Set(value As Integer)
            m_iTagCollectionIntervalMS = value
        End Set
    End Property

    Public Property WaitToSendAlertMS As Integer
        Get
            Return m_iWaitToSendAlertMS
        End Get
        Set(ByVal value As Integer)
            m_iWaitToSendAlertMS = value
        End Set
    End Property

    ''' <summary>
    ''' Only sets the two connection flags; it does not stop the pruning thread or dispose a pending
    ''' alert timer.
    ''' </summary>
    Public Overridable Sub Close()
        m_bDisconnect = True
        m_bConnected = False
    End Sub

End Class
