' Connects an RFID manager object to the database: it reads reader and antenna rows into settings
' structures, creates the manager when there is something to run, hooks its events, and forwards
' control calls to it. Scans arrive through the TagsScanned and TagScannedThroughDoor events. The
' first path removes duplicate scans, then both paths hand each scan to SaveActivity, which checks
' it and writes a badge activity inside a transaction. Results go out through LogDownloaded,
' UserLastZoneChanged and ServerLogEvent. The shared state is m_ManagementClass: it is created
' only when reader rows are loaded and is disposed and cleared once its reader list is empty, so
' every forwarding call checks it for Nothing first. Freedom board memory is read from the
' database when settings are built, and the manager writes it back through the SaveFreedomMemory
' callback.
Imports System.Text
Imports Ralvaria.RFID.modRFIDHelpers
Imports Ralvaria.RFID.modSharedRFIDEnums
Imports Ralvaria.RFID.modXPEXPTSharedRFID

Partial Public Class cXPERFID
    ''' <summary>
    ''' Stays Nothing until UpdateOrCreateReaderThreadsFromDatabase loads at least one reader row,
    ''' and returns to Nothing whenever the manager's reader list becomes empty or
    ''' CloseReaderThreads runs; each member that forwards to it tests for Nothing first.
    ''' </summary>
    Public m_ManagementClass As Ralvaria.RFID.modRFIDManager.cRFIDManager = Nothing
    ''' <summary>
    ''' Database handle given by the constructor; in the shown code it is only passed on to the
    ''' manager's constructor when the manager is first created.
    ''' </summary>
    Dim m_db As Ralvaria.Utilities.cDb = Nothing

    ''' <summary>
    ''' Raised with the activity models that were saved, by both scan-processing paths and by
    ''' ProcessLogDownloadedInXPE after its commit.
    ''' </summary>
    Public Event LogDownloaded(lst As List(Of Ralvaria.Models.ActivityData)) 'RFID Logs Added
    Public Sub RaiseLogDownloaded(lst As List(Of Ralvaria.Models.ActivityData))
        RaiseEvent LogDownloaded(lst)
    End Sub

    ''' <summary>
    ''' Carries last-seen updates for users scanned into the zone they already occupy, which
    ''' SaveActivity produces instead of an activity when DisplayTimeSinceLastSeenTimestamp is on.
    ''' </summary>
    Public Event UserLastZoneChanged(lst As List(Of Ralvaria.Models.UserLastZoneData))
    Public Sub RaiseUserLastZoneChanged(lst As List(Of Ralvaria.Models.UserLastZoneData))
        RaiseEvent UserLastZoneChanged(lst)
    End Sub

    ''' <summary>
    ''' Carries warning entries for scans that did not produce a saved activity, gathered while one
    ''' batch of scans is processed.
    ''' </summary>
    Public Event ServerLogEvent(lst As List(Of Ralvaria.Utilities.Logging.LogEntry)) 'Server Log Added
    Public Sub RaiseServerLogEvent(lst As List(Of Ralvaria.Utilities.Logging.LogEntry))
        RaiseEvent ServerLogEvent(lst)
    End Sub
    ''' <summary>
    ''' Raised only by SaveFreedomMemory, after the board memory has been written to freedom_memory,
    ''' with values read from that memory's header bytes.
    ''' </summary>
    Public Event FreedomBoardUpdated(iRFIDReaderId As Integer, iBadges As Integer, iBadgeLength As Integer, iCurrentINdex As Integer) 'Board Updated

    Private Sub RaiseFreedomBoardUpdated(iRFIDReaderId As Integer, iBadges As Integer, iBadgeLength As Integer, icurrentindex As Integer)
        RaiseEvent FreedomBoardUpdated(iRFIDReaderId, iBadges, iBadgeLength, icurrentindex)
    End Sub

    ''' <summary>
    ''' Does not create the RFID manager; that happens on the first
    ''' UpdateOrCreateReaderThreadsFromDatabase call that finds readers. The service host stored
    ''' here is what SaveActivity and ProcessLogDownloadedInXPE use to write activities.
    ''' </summary>
    Public Sub New(db As Ralvaria.Utilities.cDb, serviceHost As cXPEServiceHost)
        m_db = db
        m_serviceHost = serviceHost
    End Sub

    ''' <summary>
    ''' Wires this object to the manager's four events and then starts it. Handlers are attached
    ''' before Start so that no event raised at startup is missed.
    ''' </summary>
    Private Sub AddHandlers()
        If m_ManagementClass IsNot Nothing Then
            ' Each RemoveHandler before its AddHandler means a repeated call leaves one
            ' subscription per event instead of stacking duplicates, so every scan is saved once.
            RemoveHandler m_ManagementClass.TagsScanned, New Ralvaria.RFID.modRFIDManager.cRFIDManager.TagsScannedEventHandler(AddressOf ProcessManagementLoopLog)
            AddHandler m_ManagementClass.TagsScanned, New Ralvaria.RFID.modRFIDManager.cRFIDManager.TagsScannedEventHandler(AddressOf ProcessManagementLoopLog)

            RemoveHandler m_ManagementClass.SetPersonelToMatch, New Ralvaria.RFID.modRFIDManager.cRFIDManager.SetPersonelToMatchEventHandler(AddressOf SendPersonelToRFIDManager)
            AddHandler m_ManagementClass.SetPersonelToMatch, New Ralvaria.RFID.modRFIDManager.cRFIDManager.SetPersonelToMatchEventHandler(AddressOf SendPersonelToRFIDManager)

            RemoveHandler m_ManagementClass.TagScannedThroughDoor, New Ralvaria.RFID.modRFIDManager.cRFIDManager.TagScannedThroughDoorEventHandler(AddressOf ProcessManagementLoopLogTrend)
            AddHandler m_ManagementClass.TagScannedThroughDoor, New Ralvaria.RFID.modRFIDManager.cRFIDManager.TagScannedThroughDoorEventHandler(AddressOf ProcessManagementLoopLogTrend)

            RemoveHandler m_ManagementClass.RFIDMessage, New Ralvaria.RFID.modRFIDManager.cRFIDManager.RFIDMessageEventHandler(AddressOf HandleRFIDMessage)
            AddHandler m_ManagementClass.RFIDMessage, New Ralvaria.RFID.modRFIDManager.cRFIDManager.RFIDMessageEventHandler(AddressOf HandleRFIDMessage)

            ' Start is reached only when a manager exists, and only after all handlers are
            ' attached.
            m_ManagementClass.Start()
        End If
    End Sub

    ''' <summary>
    ''' With no manager, a new empty dictionary is returned, so callers can enumerate or count the
    ''' result without a Nothing check.
    ''' </summary>
    Public Function GetRFIDReaderList() As Concurrent.ConcurrentDictionary(Of Integer, Ralvaria.RFID.cBaseRFIDClass)
        If m_ManagementClass IsNot Nothing Then
            Return m_ManagementClass.GetRFIDReaderList
        Else
            Return New Concurrent.ConcurrentDictionary(Of Integer, Ralvaria.RFID.cBaseRFIDClass)
        End If
    End Function

    ''' <summary>
    ''' Returns -1 when no manager exists; in that case sIPAddress is left as the caller passed it.
    ''' </summary>
    Public Function GetReaderState(iReaderID As Integer, ByRef sIPAddress As String) As Integer
        Dim iState As Integer = -1
        If m_ManagementClass IsNot Nothing Then
            iState = m_ManagementClass.GetReaderState(iReaderID, sIPAddress)
        End If
        Return iState
    End Function

    ''' <summary>
    ''' Turns the reader off in the database first, and this happens even when no manager is
    ''' running. A negative id skips the database update but is still forwarded to the manager.
    ''' </summary>
    Public Sub NotifyReadersRemoval(iReaderID As Integer)
        If iReaderID > -1 Then
            Dim sSQL As String = "UPDATE rfid_readers SET enabled = 0 WHERE id = " & iReaderID
            Dim sErr As String = ""
            Ralvaria.DatabaseSync.modDatabase.ExecuteNonQuery(sSQL, sErr)
        End If

        If m_ManagementClass IsNot Nothing Then
            m_ManagementClass.NotifyReadersRemoval(iReaderID)
            ' Once the last reader is gone, the manager is disposed and cleared, so the next
            ' UpdateOrCreateReaderThreadsFromDatabase call builds a fresh one and attaches
            ' handlers again.
            If m_ManagementClass.GetRFIDReaderList.Count = 0 Then
                m_ManagementClass.Dispose()
                m_ManagementClass = Nothing
            End If
        Else
            ' Only logs an error. The database row has already been disabled above.
            AddToAppSpecificDatabaseLog("Reader removal called but management class did not exist. Reader id = " & iReaderID, Ralvaria.Utilities.Logging.LOG_TYPE.ERR, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID)
        End If

    End Sub
    ''' <summary>
    ''' Forwards to the manager when one exists; without one the call does nothing.
    ''' </summary>
    Public Sub NotifyReadersDisconnect(iReaderID As Integer)
        If m_ManagementClass IsNot Nothing Then
            m_ManagementClass.NotifyReadersDisconnect(iReaderID)
        End If
    End Sub

    ''' <summary>
    ''' Passes the gate, antenna port and duration straight through; nothing happens if no manager
    ''' is running.
    ''' </summary>
    Public Sub NotifyReaderToActuateRelay(bOpenGate As Boolean, iReaderID As Integer, iAntennaPort As Integer, iSeconds As Integer)
        If m_ManagementClass IsNot Nothing Then
            m_ManagementClass.NotifyReaderToActuateRelay(bOpenGate, iReaderID, iAntennaPort, iSeconds)
        End If
    End Sub

    ''' <summary>
    ''' Both lists are optional and are passed on as given, including Nothing, so how an absent list
    ''' is handled is decided by the manager.
    ''' </summary>
    Public Sub NotifyReadersToUpdatePersonel(Optional lsBadgeNo As List(Of Ralvaria.Models.BadgeData) = Nothing, Optional lsBadgesToDelete As List(Of String) = Nothing)
        If m_ManagementClass IsNot Nothing Then
            m_ManagementClass.NotifyReadersToUpdatePersonel(lsBadgeNo, lsBadgesToDelete)
        End If
    End Sub

    Public Sub NotifyReadersToDeleteActivities(iReaderId As Integer)
        If m_ManagementClass IsNot Nothing Then
            m_ManagementClass.NotifyReadersToDeleteActivities(iReaderId)
        End If
    End Sub

    Public Sub NotifyReaderToRestoreFactoryDefaults(iReaderId As Integer)
        If m_ManagementClass IsNot Nothing Then
            m_ManagementClass.NotifyReaderToRestoreFactoryDefaults(iReaderId)
        End If
    End Sub

    ''' <summary>
    ''' Stops reader threads before disposing. Clearing the field lets a later
    ''' UpdateOrCreateReaderThreadsFromDatabase create a new manager.
    ''' </summary>
    Public Sub CloseReaderThreads()
        If m_ManagementClass IsNot Nothing Then
            m_ManagementClass.CloseReaderThreads()
            m_ManagementClass.Dispose()
            m_ManagementClass = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The arguments are reordered for the manager's UpdateSettings. For example,
    ''' dSmoothingCoefficient becomes its seventh argument and bRFIDDebug its eighth. Three of its
    ''' slots, which this method does not expose, receive -1 or -1D. Keep the positions matched if
    ''' either signature changes.
    ''' </summary>
    Public Sub UpdateRFIDSettings(iSeconds As Integer, iTrendIntervalTimeoutMS As Integer, iTrendProcessPercentageThreshold As Integer, iTrendProcessThresholdMinScans As Integer, dSmoothingCoefficient As Decimal, iIntervalMS As Integer, iNullValuesToAverage As Integer, bRequireActivityFromBothEntryAndExit As Boolean, iRFIDNullValuesToTrim As Integer, iRFIDEvaluationMethod As Integer, bRFIDDebug As Boolean)
        If m_ManagementClass IsNot Nothing Then
            m_ManagementClass.UpdateSettings(iSeconds, iTrendIntervalTimeoutMS, iTrendProcessPercentageThreshold, iTrendProcessThresholdMinScans, bRequireActivityFromBothEntryAndExit, iIntervalMS, dSmoothingCoefficient, bRFIDDebug, iNullValuesToAverage, iRFIDNullValuesToTrim, -1, iRFIDEvaluationMethod, -1D, -1)
        End If
    End Sub
    ''' <summary>
    ''' Kicks off any readers needed before getting the settings and adding the readers if added or updating existing
    ''' </summary>
    ''' <param name="iReaderID">if set to overwrite all all readers and just update the one selected</param>
    Public Function UpdateOrCreateReaderThreadsFromDatabase(Optional iReaderID As Integer = -1) As List(Of Ralvaria.RFID.cBaseRFIDClass)
        ' A non-negative id means only that reader is reloaded; the manager receives this flag so
        ' it can update that reader alone and leave the others running.
        Dim bUpdatingSingleReader As Boolean = iReaderID > -1
        Dim lsRfidReaderSettings As New List(Of Ralvaria.RFID.modXPEXPTSharedRFID.RFIDReaderInfo)
        Dim lsPerm As New List(Of Integer)
        Dim lsReadersToKickOff As List(Of Ralvaria.RFID.cBaseRFIDClass)

        ' Re-enables the reader row before the select below, so the enabled value read back for
        ' this reader is 1.
        If iReaderID > -1 Then
            Dim sSQL As String = "UPDATE rfid_readers SET enabled = 1 WHERE id = " & iReaderID
            Dim sErr As String = ""
            Ralvaria.DatabaseSync.modDatabase.ExecuteNonQuery(sSQL, sErr)
        End If

        ' Deleted readers are always excluded; with an id, the filter narrows to that one row.
        Dim sWhere As String = ""
        If iReaderID = -1 Then
            sWhere = "WHERE rf.deleted_at IS NULL"
        Else
            sWhere = "WHERE rf.id=" & iReaderID & " AND rf.deleted_at IS NULL"
        End If
        Dim sSqlSelect As String = "SELECT rf.id,rf.name,rf.rfid_reader_type_id as type_id,rf.number_of_antennas, rf.ip_address, rf.port, rf.other_settings, rf.enabled, rf.only_known_badges, rf.connection_mode, rf.single_tag_mode, rf.tag_collection_interval_ms, wait_to_send_alert_ms, rf.convert_tag_scans_to_decimal FROM rfid_readers rf " & sWhere
        Dim sErr2 As String = ""
        Dim drResults As DataRowCollection = Ralvaria.DatabaseSync.modDatabase.GetDataRowsBySQL(sSqlSelect, Nothing, Nothing, sErr2)
        ' Nothing signals a query error. The error is logged, an empty list is returned, and the
        ' existing manager is left untouched.
        If drResults Is Nothing Then
            AddToAppSpecificDatabaseLog("Error Getting RFID Settings: " & sErr2, Ralvaria.Utilities.Logging.LOG_TYPE.ERR, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID)
            Return New List(Of Ralvaria.RFID.cBaseRFIDClass)
        End If

        ' With no matching rows, the method returns before any manager is created or disposed.
        If drResults.Count = 0 Then
            Return New List(Of Ralvaria.RFID.cBaseRFIDClass)
        End If

        Dim liReaderIDs As New List(Of Integer)
        For Each row As DataRow In drResults
            Dim rfidGetSettings As New Ralvaria.RFID.modXPEXPTSharedRFID.RFIDReaderInfo
            ' The NullTo helpers turn database nulls into default values, so missing columns give
            ' zero, empty or false settings instead of exceptions.
            rfidGetSettings.iRFIDReaderID = Ralvaria.Utilities.modGeneral.NullToInteger(row("id"))
            rfidGetSettings.sIPAddress = Ralvaria.Utilities.modGeneral.NullToString(row("ip_address"))
            rfidGetSettings.iTCPPort = Ralvaria.Utilities.modGeneral.NullToInteger(row("port"))
            rfidGetSettings.bEnabled = Ralvaria.Utilities.modGeneral.NullToBoolean(row("enabled"))
            rfidGetSettings.sReaderName = Ralvaria.Utilities.modGeneral.NullToString(row("name"))
            rfidGetSettings.iTypeId = Ralvaria.Utilities.modGeneral.NullToInteger(row("type_id"))
            rfidGetSettings.bOnlyKnownTags = Ralvaria.Utilities.modGeneral.NullToBool(row("only_known_badges"))
            rfidGetSettings.iConnectionType = Ralvaria.Utilities.modGeneral.NullToInteger(row("connection_mode"))
            rfidGetSettings.bSingleTagMode = Ralvaria.Utilities.modGeneral.NullToBool(row("single_tag_mode"))
            rfidGetSettings.iTagCollectionInterval = Ralvaria.Utilities.modGeneral.NullToInteger(row("tag_collection_interval_ms"))
            rfidGetSettings.iWaitToSendAlertMS = Ralvaria.Utilities.modGeneral.NullToInteger(row("wait_to_send_alert_ms"))

            ' Serial readers reuse the network columns: ip_address holds the COM port number and
            ' port holds the baud rate. For example, ip_address "3" and port 9600 give iComPort 3
            ' and iBaudRate 9600; text that is not a number leaves iComPort at 0.
            If rfidGetSettings.iConnectionType = modRFIDHelpers.CONNECTION_MODE.CONNECTION_MODE_SERIAL Then
                Integer.TryParse(rfidGetSettings.sIPAddress, rfidGetSettings.iComPort)
                rfidGetSettings.iBaudRate = rfidGetSettings.iTCPPort
            End If
            ' other_settings is a single text column read by key through
            ' GetSettingsFromOtherSetting. It is parsed again for each key read below.
            rfidGetSettings.sUsername = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "username")
            rfidGetSettings.sPassword = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "password")
            Dim sSecondsUntilUpdatePersonel As String = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "seconds_until_update_personel")
            ' Convert.ToInt32 is used here, so a stored value must be valid integer text; a
            ' missing or empty key leaves the field at its default.
            If Not String.IsNullOrEmpty(sSecondsUntilUpdatePersonel) Then
                rfidGetSettings.iSecondsUntilUpdatePersonel = System.Convert.ToInt32(sSecondsUntilUpdatePersonel)
            End If
            Dim sNumberMillisecondsVend As String = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "milliseconds_vend_gate")
            If Not String.IsNullOrEmpty(sNumberMillisecondsVend) Then
                rfidGetSettings.iNumberofMillisecondsVendGate = System.Convert.ToInt32(sNumberMillisecondsVend)
            End If

            Dim sSearchMode As String = ""
            Dim sReaderMode As String = ""
            Dim sAntenaPorts As String = ""
            Dim sSession As String = ""
            Dim sPower As String = ""

            ' Search mode, reader mode, session and the reconnect tuning keys are read only for
            ' UHF_PRS readers.
            If rfidGetSettings.iTypeId = RFID_READER_TYPES.UHF_PRS Then
                sSearchMode = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "search_mode")
                sReaderMode = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "reader_mode")
                sSession = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "session")
                sPower = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "power")
                ' The string is assigned to an integer field, which relies on Visual Basic's
                ' implicit string-to-number conversion; an empty value is skipped so the field
                ' keeps its default.
                If sSearchMode <> "" Then
                    rfidGetSettings.iSearchMode = sSearchMode
                End If

                If sReaderMode <> "" Then
                    rfidGetSettings.iReaderMode = sReaderMode
                End If

                If sSession <> "" Then
                    rfidGetSettings.iSession = sSession
                End If

                ' The third argument is the default used when the key is absent (0 failures, 5,
                ' 3000 ms, false). If the stored text does not parse, TryParse leaves the field at
                ' 0 or False, not at that default.
                Integer.TryParse(GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "reboot_after_failures", "0"),
                                 rfidGetSettings.iRebootAfterFailures)

                Integer.TryParse(GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "link_down_threshold", "5"),
                rfidGetSettings.iLinkDownThreshold)

                Integer.TryParse(GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "keep_alive_timeout", "3000"),
                                 rfidGetSettings.iKeepAliveTimeout)

                Boolean.TryParse(GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "query_mode", "false"),
                                 rfidGetSettings.bQueryMode)
            End If

            ' These three types take their antenna list and power from other_settings; this read
            ' of power replaces the PRS read above with the same key. Every other type is limited
            ' to antenna port 1.
            If rfidGetSettings.iTypeId = RFID_READER_TYPES.UHF_APEXX Or rfidGetSettings.iTypeId = RFID_READER_TYPES.UHF_PRS Or rfidGetSettings.iTypeId = RFID_READER_TYPES.UHF_FREEDOM Then
                sAntenaPorts = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "antenna_ports")
                sPower = GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "power")
            Else
                sAntenaPorts = "1" 'just the one port for RFIDeas
            End If

            ' Freedom boards start from the memory image saved in freedom_memory. iLastReadByte is
            ' filled by reference when a stored image exists.
            If rfidGetSettings.iTypeId = RFID_READER_TYPES.UHF_FREEDOM Then 'freedom board read/load
                rfidGetSettings.FreedomMemory = GetByteArrayForFreedom(rfidGetSettings.iRFIDReaderID, rfidGetSettings.iLastReadByte)
                ' These values are stored as text read from other_settings, with defaults "7" and
                ' "False" when the keys are absent.
                rfidGetSettings.DaysBetweenPurge = Ralvaria.RFID.modRFIDHelpers.GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "days_between_purge", "7")
                rfidGetSettings.FreedomVersionOld = Ralvaria.RFID.modRFIDHelpers.GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "version_old", "False")
                ' badge_allocation defaults to 10000; unparsable text leaves iBadgeAllocation at
                ' 0.
                Integer.TryParse(GetSettingsFromOtherSetting(Ralvaria.Utilities.modGeneral.NullToString(row("other_settings")), "badge_allocation", "10000"), rfidGetSettings.iBadgeAllocation)
            End If

            ' The antenna port text is placed directly into the IN list, so it is expected as
            ' comma-separated numbers. For example, "1,2" selects the readers rows on ports 1 and
            ' 2 of this physical reader.
            Dim sSqlSelectAntennas As String = "SELECT id, door_id, antenna_port, rfid_entry_mode, rfid_process_as_trend, enable_same_zone_entry FROM readers WHERE deleted_at IS NULL AND rfid_reader_id = " & rfidGetSettings.iRFIDReaderID & " AND antenna_port IN( " & sAntenaPorts & ")"
            Dim sErr3 As String = ""
            Dim dtAntResults As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL(sSqlSelectAntennas, sErr:=sErr3)

            Dim liAntenna As New List(Of Integer)
            Dim lsAntResults As New List(Of Ralvaria.RFID.modXPEXPTSharedRFID.RFIDAntennaInfo)
            ' If no antenna rows match, the reader is still added below, with an empty antenna
            ' list.
            If dtAntResults IsNot Nothing AndAlso dtAntResults.Rows IsNot Nothing AndAlso dtAntResults.Rows.Count > 0 Then
                For Each dr As DataRow In dtAntResults.Rows
                    'get all the enabled entry zones touching this reader (R.rfid_readers), consolidate all the modes they have
                    'for each antennnaport (R.readers), get the devices (R.devices) that have that address, evaluate/record their activity
                    lsPerm.Add(Ralvaria.Utilities.modGeneral.NullToInteger(dr("id")))
                    ' One RFIDAntennaInfo is built per readers row. Its ReaderID is that logical
                    ' reader's id, not the rfid_readers id, and SaveActivity later looks it up as
                    ' ra.iReaderID.
                    Dim rai As New Ralvaria.RFID.modXPEXPTSharedRFID.RFIDAntennaInfo
                    rai.ReaderID = Ralvaria.Utilities.modGeneral.NullToInteger(dr("id"))
                    If rfidGetSettings.iTypeId = RFID_READER_TYPES.UHF_PRS Then 'PRS processing
                        rai.AntennaPort = Ralvaria.Utilities.modGeneral.NullToInteger(dr("antenna_port"))
                    Else
                        rai.AntennaPort = Ralvaria.Utilities.modGeneral.NullToInteger(dr("antenna_port"))
                    End If
                    ' Each antenna row contributes exactly one entry mode, taken from
                    ' rfid_entry_mode.
                    rai.liModes.Add(Ralvaria.Utilities.modGeneral.NullToInteger(dr("rfid_entry_mode")))
                    rai.bProcessAsTrend = Ralvaria.Utilities.modGeneral.NullToBoolean(dr("rfid_process_as_trend"))
                    rai.bProcessActivitiesTwice = Ralvaria.Utilities.modGeneral.NullToBool(dr("enable_same_zone_entry"))
                    rai.LocationID = Ralvaria.Utilities.modGeneral.NullToInteger(dr("door_id"))
                    rai.LocationType = modRFIDHelpers.ANTENNA_LOCATION_TYPES.DOOR
                    ' The reader-level known-badge flag is copied onto every antenna, so filtering
                    ' can be decided per scan later in SaveActivity.
                    rai.bOnlyKnownTags = If(rfidGetSettings.bOnlyKnownTags = 0, False, True)
                    rai.ReaderType = rfidGetSettings.iTypeId
                    rai.bSingleTagMode = rfidGetSettings.bSingleTagMode
                    ' Power is set only when configured, so an empty setting leaves the
                    ' structure's default in place.
                    If Not String.IsNullOrEmpty(sPower) Then rai.Power = sPower
                    lsAntResults.Add(rai)
                Next
            End If
            ' The antenna list is attached to the reader, and the reader is added to the batch
            ' given to the manager.
            rfidGetSettings.lAntennaInfo = lsAntResults
            lsRfidReaderSettings.Add(rfidGetSettings)
        Next

        ' The manager is created lazily, only when there are readers to run, using the global RFID
        ' settings. SaveFreedomMemory is passed as the callback through which it writes board
        ' memory back.
        If m_ManagementClass Is Nothing And lsRfidReaderSettings.Count > 0 Then
            m_ManagementClass = New Ralvaria.RFID.modRFIDManager.cRFIDManager(m_db, modXpressEntry.g_Settings.RFIDDownloadInterval, RFID_FILTER_MODE.ACTIVITY_FILTER, New Ralvaria.RFID.modXPEXPTSharedRFID.SaveMemoryEvent(AddressOf SaveFreedomMemory), modXpressEntry.g_Settings.RFIDDTrendIntervalms, modXpressEntry.g_Settings.RFIDTrendPercentageThreshold, modXpressEntry.g_Settings.RFIDTrendThresholdMinScans, modXpressEntry.g_Settings.RFIDNullValuesToAverageScans, modXpressEntry.g_Settings.RfidSmoothingCoefficient, modXpressEntry.g_Settings.RFIDEvaluationInterval, modXpressEntry.g_Settings.RFIDRequireActivityFromEntryAndExit, modXpressEntry.g_Settings.RFIDNullValuesToTrim, modXpressEntry.g_Settings.RFIDEvaluationMethod, modXpressEntry.g_Settings.RFIDDebug)
            ' Handlers are attached and the manager started only for a newly created manager; an
            ' existing one keeps its subscriptions.
            AddHandlers()
        End If

        'starting a readers thread also ends the prior one
        lsReadersToKickOff = New List(Of Ralvaria.RFID.cBaseRFIDClass)
        ' The manager starts or restarts threads for the given readers and returns the readers it
        ' kicked off, which this method returns to its caller.
        If m_ManagementClass IsNot Nothing Then
            lsReadersToKickOff = m_ManagementClass.UpdateOrCreateReaderThreadsFromDatabase(lsRfidReaderSettings, bUpdatingSingleReader)
        End If

        ' If the manager ends up with no readers after the update, it is disposed and cleared.
        ' This keeps Nothing meaning "no readers running" for every other member.
        If m_ManagementClass IsNot Nothing Then
            If m_ManagementClass.GetRFIDReaderList.Count = 0 Then
                m_ManagementClass.Dispose()
                m_ManagementClass = Nothing
            End If
        End If

        ' Holds the manager's list, or an empty list when no manager exists.
        Return lsReadersToKickOff
    End Function


    ''' <summary>
    ''' Returns the live manager or Nothing; callers must check, because removal and close calls can
    ''' clear it at any time.
    ''' </summary>
    Public Function getRFIDManager() As Ralvaria.RFID.modRFIDManager.cRFIDManager
        Return m_ManagementClass
    End Function

    ''' <summary>
    ''' Every manager message goes to the application log with its level. Only ERR-level messages
    ''' also create a system alert. SaveActivity calls this too, at INFO level, for rejected repeat
    ''' scans.
    ''' </summary>
    Public Sub HandleRFIDMessage(sMsg As String, lvl As Ralvaria.Utilities.Logging.LOG_TYPE, sTag As String)
        AddToAppSpecificDatabaseLog("RFID Manager Message-" & vbNewLine & sMsg, lvl, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID)
        If lvl = Ralvaria.Utilities.Logging.LOG_TYPE.ERR Then
            Ralvaria.Alerts.modAlerts.AddNewAlert("RFID Manager Alert", sMsg, "RFID Manager", Ralvaria.Alerts.modAlerts.ALERT_SOURCE_TYPES.system)
        End If
    End Sub

    ''' <summary>
    ''' Handler for TagsScanned. It works in two phases: first it picks which scans to keep, then it
    ''' saves them. An empty list does nothing and raises no events.
    ''' </summary>
    Private Sub ProcessManagementLoopLog(lRa As List(Of RecentActivity))
        If lRa.Count >= 1 Then
            Dim sErr As String = ""
            Dim lsRaToUse As New List(Of RecentActivity)
            Dim lsDataForAppsManifest As New List(Of Ralvaria.Models.ActivityData)
            Dim lsDataForUserLastZone As New List(Of Ralvaria.Models.UserLastZoneData)
            Dim dtAdded As New List(Of Ralvaria.Utilities.Logging.LogEntry)
            Try
                For Each ra As RecentActivity In lRa
                    'here were finding out which activities should be added to the DB 1 tag number
                    'can only appear once in any 1 location. So no 2 entries or 2 exits or we'll have sync issues
                    'and that exit or entry should only have 1 tag number at a time
                    Dim bSaveThis As Boolean = True
                    ' Scans without a positive location are dropped silently and never logged.
                    If ra.LocationID > 0 Then 'no locationid is not of any interest to us in XPE
                        ' These scans skip the duplicate check and are always kept. They still sit
                        ' in the kept list, so a later scan of another type with the same location
                        ' and tag can replace one of them.
                        If ra.ReaderType = RFID_READER_TYPES.UHF_FREEDOM Or ra.ReaderType = RFID_READER_TYPES.NONE Or ra.bSingleTagModeScan Then 'no reader aka: do no processing for all activities reported in without a reader type, single tag mode scans are always saved
                            lsRaToUse.Add(ra)
                        Else
                            ' Linear search through the scans kept so far. Only the first entry
                            ' with the same location and tag is considered.
                            For i As Integer = 0 To lsRaToUse.Count - 1
                                Dim existingRa As RecentActivity = lsRaToUse(i)
                                ' Each "= True" compares a Boolean with True, so this reduces to
                                ' "same location and same tag".
                                If existingRa.LocationID = ra.LocationID = True And existingRa.TagNo = ra.TagNo = True Then
                                    ' For UHF_AWID readers the stronger signal wins. For example,
                                    ' if the kept RSSI is -60 and the new scan's is -55, the new
                                    ' scan replaces it; if it were -65, it would be dropped.
                                    ' Either way the new scan is not appended.
                                    If ra.ReaderType = RFID_READER_TYPES.UHF_AWID Then
                                        If existingRa.RSSI < ra.RSSI Then
                                            lsRaToUse(i) = ra
                                            bSaveThis = False
                                            Exit For
                                            'this option where we replace the item with a better one in the for loop but still save it works because we don't save in the for loop
                                            'if we did save it we would make a duplicate thats found along with the original one
                                        Else
                                            bSaveThis = False
                                            Exit For
                                        End If
                                    Else
                                        ' Other reader types keep the scan with the larger
                                        ' millisecond value. For example, scans with 100, 250 and
                                        ' 180 keep 100 first, then swap to 250, and then drop 180.
                                        If existingRa.MillisecondsFromDavesPrime < ra.MillisecondsFromDavesPrime Then
                                            lsRaToUse(i) = ra
                                            bSaveThis = False
                                            Exit For
                                        Else
                                            bSaveThis = False
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                            ' Only a scan that matched no kept entry is appended, so each location
                            ' and tag pair appears at most once among the checked types.
                            If bSaveThis Then
                                lsRaToUse.Add(ra)
                            End If
                        End If
                    End If
                Next

                If lsRaToUse.Count > 0 Then
                    For Each ra2 As RecentActivity In lsRaToUse
                        Dim actModel As Ralvaria.Models.ActivityData = Nothing
                        Dim ulzEntry As Ralvaria.Models.UserLastZoneData = Nothing
                        ' Starts as True because SaveActivity sets it False only on rejection
                        ' paths.
                        Dim bActivitySaved As Boolean = True
                        ' The three outcomes below follow SaveActivity's outputs. A saved model is
                        ' announced as an activity. A last-zone update comes back with no model,
                        ' even though the flag stays True. Anything else becomes a warning that
                        ' carries sErr.
                        actModel = SaveActivity(ra2, ulzEntry, dtAdded, sErr, bActivitySaved)
                        If bActivitySaved And actModel IsNot Nothing Then
                            lsDataForAppsManifest.Add(actModel)
                        ElseIf ulzEntry IsNot Nothing Then
                            lsDataForUserLastZone.Add(ulzEntry)
                        Else
                            'an activity whose map is not enabled or whose zones are not in the same group as any reader
                            dtAdded.Add(New Ralvaria.Utilities.Logging.LogEntry(Ralvaria.Utilities.Logging.LOG_TYPE.WARN, "Activity was not saved: " & sErr, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID))
                        End If
                    Next
                End If

            Catch ex As Exception
                ' An exception stops the loop, but whatever was collected before it is still
                ' raised below, so listeners may receive a partial batch.
                sErr &= vbNewLine & "Handled Exception: " & ex.Message
                AddToAppSpecificDatabaseLog(sErr, Ralvaria.Utilities.Logging.LOG_TYPE.ERR, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID)
            End Try
            ' Events are raised outside the Try block, so an exception in a listener is not caught
            ' by this method.
            If lsDataForAppsManifest.Count > 0 Then RaiseLogDownloaded(lsDataForAppsManifest)
            If lsDataForUserLastZone.Count > 0 Then RaiseUserLastZoneChanged(lsDataForUserLastZone)
            If dtAdded.Count > 0 Then RaiseServerLogEvent(dtAdded)
        End If

    End Sub

    ''' <summary>
    ''' Turns one scan into a saved activity. The steps run in order: normalize the tag, apply the
    ''' known-badge filter, look up the badge and update its battery, resolve the reader's zones,
    ''' reject repeats, check permission, short-circuit when the user is already in the zone, then
    ''' save in a transaction. It returns the created model or Nothing. The outputs are
    ''' bActivitySaved, sErr and ulzData, which is set only on the already-in-zone path.
    ''' </summary>
    Private Function SaveActivity(ra As RecentActivity, ByRef ulzData As Ralvaria.Models.UserLastZoneData, ByRef lsLogData As List(Of Ralvaria.Utilities.Logging.LogEntry), ByRef sErr As String, ByRef bActivitySaved As Boolean) As Ralvaria.Models.ActivityData
        Dim bSuccess As Boolean = True
        Dim iCount As Integer = 0
        Dim iUserID As Integer = -1
        Dim sUserName As String = ""
        Dim iBadgeID As Integer = -1
        Dim sBadgeNo As String = ""
        Dim iReaderMode As Integer = -1
        Dim bSuccessful As Boolean = False
        Dim iReaderID As Integer = -1
        Dim iDoor As Integer = -1
        Dim iFromZone As Integer = -1
        Dim iToZone As Integer = -1
        Dim sMessage As String = ""
        Dim iCurrentZoneId As Integer = -1
        Dim sTagNo As String = ra.TagNo
        iCount += 1

        ' Wiegand conversion first builds a hex string with a bit-count prefix. A tag that already
        ' contains "0x" is used as is. Shorter tags are padded to 8 characters with a 26-bit
        ' prefix. Longer tags get 4 bits per character, so a 10-character tag gets a 40-bit
        ' prefix.
        If modXpressEntry.g_Settings.RFIDEnableWiegandBadgeConversion = True Then
            Dim sHexString As String = ""
            If sTagNo.Contains("0x") Then
                sHexString = sTagNo
            Else
                If sTagNo.Length < 8 Then
                    'put the leading zeros back onto the front of short cards
                    While sTagNo.Length < 8
                        sTagNo = "0" & sTagNo
                    End While
                    Dim iBits As Integer = 26
                    sHexString = "0x" & Ralvaria.Utilities.modBaseConversions.Conversions.IntToHex(iBits, 1) & sTagNo
                Else
                    Dim iBits As Integer = (sTagNo.Length * 4) ' base 16 is 4 bits
                    sHexString = "0x" & Ralvaria.Utilities.modBaseConversions.Conversions.IntToHex(iBits, 1) & sTagNo
                End If
            End If

            ' The decoder reads the hex string using the global Wiegand format table. Its ToString
            ' result becomes the badge number used for every lookup that follows.
            Dim inWiegand As New Ralvaria.Utilities.cWiegandBadgeInput(Ralvaria.Utilities.cWiegandBadgeInput.DATA_SOURCE.HEX_STRING,
                                                          sHexString,
                                                          26,
                                                          1,
                                                          Ralvaria.Utilities.modWiegandFormats.g_aWF
                                                      )

            ' An empty decode result is replaced with a fixed placeholder text, which then passes
            ' through the badge lookups like any other tag.
            If Not String.IsNullOrEmpty(inWiegand.ToString) Then
                sTagNo = inWiegand.ToString
            Else
                sTagNo = "Unknown Badge Format"
            End If
            ' Only records the error text; processing continues with the unconverted or -1 value.
            If sTagNo.Contains("0x") Or sTagNo = "-1" Then
                sErr = "Invalid Tag: " & vbNewLine & "Tag Number- " & sTagNo & vbNewLine & "TimeStamp- " & ra.TimeStamp & vbNewLine & "Hex String- " & sHexString
            End If
        End If

        'In case we get something too long, or find out a specific badge config is too long for this db then we prevent the
        'badge from being added to the db (and assume it was invalid (we can't save this badge number completely in our db)).
        If sTagNo.StartsWith("0x") = False Then
            ' Leading nulls are stripped only from tags that do not carry a "0x" prefix.
            sTagNo = Ralvaria.Utilities.modByteFunctions.ShaveNullOffFrontOfHexString(sTagNo)
        End If
        ' Badge numbers are limited to 150 characters, or 24 for scans with no reader type,
        ' keeping the rightmost characters. For example, a 30-character tag from a NONE scan keeps
        ' its last 24 characters.
        Dim lMaxCharsBadge As Integer = 150
        If ra.ReaderType = RFID_READER_TYPES.NONE Then
            lMaxCharsBadge = 24
        End If
        If sTagNo.Length > lMaxCharsBadge Then
            sTagNo = sTagNo.Substring(sTagNo.Length - lMaxCharsBadge, lMaxCharsBadge)
        End If

        ' When the antenna allows only known tags, a tag with no live badge row is rejected here,
        ' before any database write.
        If ra.bProcessOnlyKnownTags Then
            Dim lBadgeCount As Long = Ralvaria.DatabaseSync.modDatabase.ExecuteScalarQuery("SELECT COUNT(b.id) FROM badges b LEFT JOIN users u ON b.user_id = u.id WHERE b.badge_no = '" & sTagNo.Replace("'", "''") & "' AND b.deleted_at IS NULL AND u.deleted_at IS NULL", Ralvaria.DatabaseSync.modDatabase.g_sConn)
            If lBadgeCount < 1 Then
                sErr = "Tag unknown= " & sTagNo
                bActivitySaved = False
                Return Nothing
            End If
        End If

        ' Only badges assigned to a live user match. If nothing matches, the user, badge and
        ' current zone stay at -1 and processing still continues.
        Dim dtUserBadgeInfo As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL("SELECT b.id AS badge_id, b.badge_no AS 'BadgeNo', user_occupancy.current_zone_id, u.id AS user_id, (u.first_name || ' ' || u.last_name) AS 'user_name', b.battery FROM badges b LEFT JOIN users u ON b.user_id = u.id LEFT JOIN user_occupancy on user_occupancy.id = u.id WHERE b.badge_no = '" & sTagNo.Replace("'", "''") & "' AND b.user_id IS NOT NULL AND b.deleted_at Is NULL And u.deleted_at Is NULL LIMIT 1", sErr:=sErr)
        If dtUserBadgeInfo IsNot Nothing AndAlso dtUserBadgeInfo.Rows.Count > 0 Then
            iUserID = Ralvaria.Utilities.modGeneral.NullToInteger(dtUserBadgeInfo.Rows(0)("user_id"))
            sUserName = Ralvaria.Utilities.modGeneral.NullToString(dtUserBadgeInfo.Rows(0)("user_name"))
            iBadgeID = Ralvaria.Utilities.modGeneral.NullToInteger(dtUserBadgeInfo.Rows(0)("badge_id"))
            iCurrentZoneId = Ralvaria.Utilities.modGeneral.NullToInteger(dtUserBadgeInfo.Rows(0)("current_zone_id"))
            sBadgeNo = Ralvaria.Utilities.modGeneral.NullToString(dtUserBadgeInfo.Rows(0)("BadgeNo"))
            Dim bSaveBattery As Boolean = False
            ' Battery levels are stored only for UHF_AWID scans. A badge is updated when no level
            ' is stored yet (-1) or when the stored level is lower than the scan's. For example, a
            ' stored 40 and a scan of 55 saves 55, while a stored 70 keeps 70.
            If ra.ReaderType = RFID_READER_TYPES.UHF_AWID Then
                'do a battery check on the badge here before anything because we still need to save the data even if the activity is rejected
                Dim lCurrentBattery As Integer = Ralvaria.Utilities.modGeneral.NullToInteger(dtUserBadgeInfo.Rows(0)("battery"), -1)
                If lCurrentBattery > -1 Then
                    If lCurrentBattery < ra.BatteryLevel Then
                        bSaveBattery = True
                    End If
                Else
                    bSaveBattery = True
                End If
            End If
            ' This write happens outside the transaction below, so it stays even if the scan is
            ' rejected later.
            If bSaveBattery Then
                Dim sValues As New List(Of String)
                Dim sValuestoI As New List(Of Object)
                sValues.Add("battery")
                sValuestoI.Add(ra.BatteryLevel)
                Ralvaria.DatabaseSync.modDatabase.UpdateRecord(sValues, sValuestoI, "badges", Ralvaria.DatabaseSync.modDatabase.g_sConn, " WHERE id = " & iBadgeID, 0, , , sErr)
            End If
        End If

        'get reader/door data so anything past this point can be prevented
        Dim dtReaderDoorInfo As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL("SELECT r.id AS reader_id, r.name AS 'Reader_Name', r.rfid_entry_mode, d.id AS door_id, d.name AS 'door_name', d.zone_1_id, d.zone_2_id, z1.name as 'zone_1_name', z2.name as 'zone_2_name', rf.id AS rfid_id FROM readers r LEFT JOIN doors d ON r.door_id = d.id LEFT JOIN rfid_readers rf ON r.rfid_reader_id = rf.id LEFT JOIN zones z1 ON d.zone_1_id = z1.id LEFT JOIN zones z2 ON d.zone_2_id = z2.id WHERE r.[rfid_reader_id] IS NOT NULL AND r.id = " & ra.iReaderID & " AND r.deleted_at IS NULL LIMIT 1", sErr:=sErr)
        ' The reader is found by the logical reader id carried on the scan. If no row is found,
        ' reader, door and zones stay -1 and are saved that way.
        If dtReaderDoorInfo IsNot Nothing AndAlso dtReaderDoorInfo.Rows.Count > 0 Then
            iReaderID = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("reader_id"))
            Dim sReader As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("Reader_Name"))
            iDoor = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("door_id"))
            Dim sDoor As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("door_name"))
            iReaderMode = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("rfid_entry_mode"))
            ' Mode 0 reverses the door's zones, so the user moves from zone 2 into zone 1. Modes
            ' 1, 3, 4 and any other value move from zone 1 into zone 2. Modes 3 and 4 also select
            ' the muster save further down.
            Select Case iReaderMode
                Case 1, 3, 4
                    iFromZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_1_id"))
                    iToZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_2_id"))
                    Dim sZone1 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_1_name"))
                    Dim sZone2 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_2_name"))
                Case 0 'exit only case
                    iFromZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_2_id"))
                    iToZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_1_id"))
                    Dim sZone1 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_1_name"))
                    Dim sZone2 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_2_name"))
                Case Else  ' EntryOnly
                    iFromZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_1_id"))
                    iToZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_2_id"))
                    Dim sZone1 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_1_name"))
                    Dim sZone2 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_2_name"))
            End Select
        End If

        ' The latest activity for this user inside the window is compared with this scan's door
        ' and zones, and an identical one rejects the scan. For example, with a 5 second setting
        ' and a scan at 12:00:10, only activities after 12:00:05 are looked at. The window is
        ' built from ra.TimeStamp converted to UTC, matching the stored timestamps.
        If modXpressEntry.g_Settings.RFIDMinSecondsBetweenActivities > 0 Then
            'check for any activity for this user same zones with slightly differnt tag no-s within how many seconds? to the door we're reading from
            Dim dtPriorActivity As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL("SELECT zone_start_id, zone_end_id, door_id FROM badge_activities WHERE user_id = " & iUserID & " AND timestamp > DATETIME('" & ra.TimeStamp.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "', '-" & modXpressEntry.g_Settings.RFIDMinSecondsBetweenActivities & " Seconds') ORDER BY id desc LIMIT 1 ", sErr:=sErr)
            ' The scan is rejected only when zone start, zone end and door all match the latest
            ' activity. The reason is logged at INFO level through HandleRFIDMessage.
            If dtPriorActivity IsNot Nothing AndAlso dtPriorActivity.Rows.Count > 0 Then
                If Ralvaria.Utilities.modGeneral.NullToInteger(dtPriorActivity.Rows(0)("zone_start_id")) = iFromZone And Ralvaria.Utilities.modGeneral.NullToInteger(dtPriorActivity.Rows(0)("zone_end_id")) = iToZone And Ralvaria.Utilities.modGeneral.NullToInteger(dtPriorActivity.Rows(0)("door_id")) = iDoor Then
                    sErr = "Tag: " & sTagNo & " Direction Determined but returned nothing because the latest recent activity was the same the same direction."
                    HandleRFIDMessage(sErr, Ralvaria.Utilities.Logging.LOG_TYPE.INFO, sTagNo)
                    bActivitySaved = False
                    Return Nothing
                End If
            End If
        End If

        'walk through the group of reader profiles of all the reader groups of this user/badge in this zone and get the validation methods, isuhf check
        Dim sProfileVerificationMethods As String = ""
        ' The profile is found through the reader's profile_id. Only verification_methods is used
        ' later, to check permission.
        Dim dtProfile As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL("SELECT verification_methods,event_duration_hours,event_error_message FROM reader_profiles WHERE id = (SELECT profile_id from readers where id=" & iReaderID & " LIMIT 1)  AND deleted_at IS NULL", sErr:=sErr)
        If dtProfile IsNot Nothing AndAlso dtProfile.Rows.Count > 0 Then
            sProfileVerificationMethods = Ralvaria.Utilities.modGeneral.NullToString(dtProfile.Rows(0)("verification_methods"))
            Dim iEventDurationHours As Integer = Ralvaria.Utilities.modGeneral.NullToInteger(dtProfile.Rows(0)("event_duration_hours"))
            Dim sEventErrorMessage As String = Ralvaria.Utilities.modGeneral.NullToString(dtProfile.Rows(0)("event_error_message"))
        End If

        'take tag number and find a user
        Dim drUser As DataRow = modXpressEntry.FindUserRowFromBadgeNumber(sTagNo)
        ' The user row used for permission comes from a separate lookup. If it finds nothing, the
        ' scan still goes on to be saved as an unsuccessful "User Not Found" activity, with any
        ' scan message appended.
        If drUser Is Nothing Then
            bSuccessful = False
            sMessage = "User Not Found"
            If Not String.IsNullOrEmpty(ra.sMessage) Then
                sMessage = sMessage & ". " & ra.sMessage
            End If
        Else
            ' Readers other than Freedom or NONE get a full permission check against the profile's
            ' methods and the destination zone. The message saved afterwards is the scan's own
            ' message.
            If ra.ReaderType <> RFID_READER_TYPES.UHF_FREEDOM And ra.ReaderType <> RFID_READER_TYPES.NONE Then
                'turn off battery checks here, because in an RFID enviornment we don't yet have the latest battery value
                bSuccessful = cXPEValidations.VerifyUserPermission(iReaderID, sMessage, sProfileVerificationMethods, drUser, iToZone,, iDoor, iReaderMode)
                sMessage = ra.sMessage
            Else 'if no reader or its a Freedom board
                ' Freedom boards and scans with no reader type keep the success flag the scan
                ' already carries.
                bSuccessful = ra.Success
                sMessage = ra.sMessage
            End If
        End If
        ' The scan's timestamp is converted to UTC in place. The caller's RecentActivity object is
        ' changed, and the last-seen update and the save both receive the UTC value.
        ra.TimeStamp = ra.TimeStamp.ToUniversalTime
        Dim sTimeStamp As String = Format(ra.TimeStamp, "yyyy-MM-dd HH:mm:ss.FFFFFFF")


        ' A scan into the user's current zone does not create an activity unless the antenna
        ' allows entering the same zone again. For example, a user in zone 7 passing a door whose
        ' destination is zone 7 only updates last-seen. Because both values default to -1, an
        ' unknown user at an unresolved reader also takes this path.
        If iToZone = iCurrentZoneId And ra.bProcessActivitiesTwice = False Then
            modXpressEntry.UpdateLastSeenInZone(iUserID, ra.TimeStamp, , , sErr)
            If modXpressEntry.g_Settings.DisplayTimeSinceLastSeenTimestamp Then

                ' With last-seen display on, the caller receives a last-zone record with
                ' bActivitySaved True and no model. The two scan handlers route this record to
                ' UserLastZoneChanged.
                ulzData = New Ralvaria.Models.UserLastZoneData
                ulzData.last_seen_timestamp = ra.TimeStamp
                ulzData.last_seen_reader_id = ra.iReaderID
                ulzData.id = iUserID 'id should match user
                ulzData.current_zone_id = iToZone
                bActivitySaved = True
                Return Nothing
            Else
                bActivitySaved = False
                sErr = "User already in zone. Tag Number= " & sTagNo
                Return Nothing
            End If
        End If

        Dim createdActivity As Ralvaria.Models.ActivityData = Nothing

        'save regardless of success true or false.
        Dim currTrans As System.Data.Common.DbTransaction = Nothing
        Dim currConn As System.Data.Common.DbConnection = Nothing

        Try
            currConn = Ralvaria.DatabaseSync.modDatabase.NewDBConnection(Ralvaria.DatabaseSync.modDatabase.g_sConn, Ralvaria.DatabaseSync.modDatabase.g_iConnType)
            currConn.Open()
            currTrans = currConn.BeginTransaction

            ' The mustering group is read inside the same transaction and is passed only to the
            ' muster save.
            Dim iMusteringGroupId As Integer = Ralvaria.DatabaseSync.modDatabase.ExecuteScalarQuery("SELECT reader_profiles.mustering_group_id as mustering_group_id from readers left join reader_profiles on readers.profile_id=reader_profiles.id where readers.id = " & iReaderID, "", currConn, currTrans)

            ' Modes 3 and 4 are saved as muster activities; every other mode goes through the
            ' normal entry-activity save.
            If iReaderMode = 3 Or iReaderMode = 4 Then 'muster door
                bSuccess = m_serviceHost.SaveMusterActivity(iReaderID, iBadgeID, sBadgeNo, ra.TimeStamp, iUserID, iDoor, sUserName, iFromZone, iToZone, iMusteringGroupId, createdActivity, sMessage, currConn, currTrans, sErr)
            Else
                bSuccess = m_serviceHost.SaveEntryActivity(iUserID, sUserName, iBadgeID, sTagNo, bSuccessful, iReaderID, iDoor, ra.TimeStamp, iFromZone, iToZone, createdActivity, sMessage, -1, 1, "", "", currConn, currTrans, sErr, "", "", "", -1)
            End If

            ' The commit happens only when the save reports success. A False result leaves the
            ' transaction uncommitted, and it is disposed in Finally.
            If bSuccess = True Then
                bActivitySaved = True
                If currTrans IsNot Nothing Then currTrans.Commit()
            End If
        Catch ex As Exception
            ' Any exception during the save rolls back and is recorded in sErr, not thrown, so the
            ' caller can keep processing the rest of the batch.
            If currTrans IsNot Nothing Then currTrans.Rollback()
            bSuccess = False
            sErr &= vbNewLine & "Handled Exception: " & ex.Message
        Finally
            ' The transaction is disposed before its connection is closed and disposed, whether or
            ' not the save succeeded.
            If currTrans IsNot Nothing Then
                currTrans.Dispose()
                currTrans = Nothing
            End If

            If currConn IsNot Nothing Then
                If (currConn.State = ConnectionState.Open) Then
                    currConn.Close()
                End If
                currConn.Dispose()
                currConn = Nothing
            End If
        End Try

        ' The failure text names the badge id, which is -1 when the tag matched no badge.
        If bSuccess = False Then
            sErr &= vbNewLine & "Failed to save entry activity for " & iBadgeID
        End If

        Return createdActivity
    End Function

    ''' <summary>
    ''' Imports rows from a downloaded reader log into badge activities for the reader whose
    ''' rfid_readers id is iID. It reads the timestamp, ownertag and etype columns, uses one
    ''' transaction for every row, and raises LogDownloaded only after the connection is released.
    ''' </summary>
    Public Function ProcessLogDownloadedInXPE(dt As DataTable, iID As Integer) As Boolean
        Dim sError As String = ""
        Dim bSuccess As Boolean = True
        Dim ActivitiesToAdd As New List(Of Ralvaria.Models.ActivityData)

        Dim currConn As System.Data.Common.DbConnection = Nothing
        Dim currTrans As System.Data.Common.DbTransaction = Nothing
        Try
            currConn = Ralvaria.DatabaseSync.modDatabase.NewDBConnection(Ralvaria.DatabaseSync.modDatabase.g_sConn, Ralvaria.DatabaseSync.modDatabase.DB_TYPES.UNKNOWN)
            currConn.Open()
            currTrans = currConn.BeginTransaction

            ' Fixed early default so the date comparison below is defined even when the lookup
            ' query fails. In that case neither flag is set, and only rows later than this default
            ' are imported.
            Dim dMinDateforThis As Date = #5/1/1999 8:30:52 AM#
            ' MAX without GROUP BY yields one row even when nothing matches, with a null maximum.
            ' The "never saved" case therefore normally reaches the empty-value branch below.
            Dim sSqlQuery As String = "SELECT MAX(ba.timestamp), r.id FROM badge_activities ba LEFT JOIN readers r ON ba.reader_id = r.id LEFT JOIN rfid_readers rf ON r.rfid_reader_id = rf.id WHERE rf.id = " & iID & " LIMIT 1"
            Dim bDoingFullSync As Boolean = False
            Dim dt2 As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL(sSqlQuery, currConn, currTrans, sError)
            If dt2 IsNot Nothing Then
                If dt2.Rows.Count > 0 Then
                    ' The column is read by the expression text "MAX(ba.timestamp)", so the select
                    ' list must keep that exact form.
                    If Ralvaria.Utilities.modGeneral.NullToString(dt2.Rows(0)("MAX(ba.timestamp)"), "") <> "" Then
                        Dim dFromSQL As Date = Date.Parse(Ralvaria.Utilities.modGeneral.NullToString(dt2.Rows(0)("MAX(ba.timestamp)"), ""))
                        dMinDateforThis = dFromSQL.ToLocalTime 'The issue is that the date we pull from xpe is timezone agnostic and treated as local time
                    Else
                        bDoingFullSync = True 'This is if the only value we have it empty
                    End If
                Else
                    bDoingFullSync = True ' This is if we haven't saved ever for this reader (ie we arve going to write everything
                End If
            End If

            Dim iCount2 As Integer = 0
            ' Only rows strictly later than the stored maximum are imported, unless this is a full
            ' sync. A row with exactly the stored latest timestamp is skipped, which avoids
            ' re-importing the last saved entry.
            For Each row As DataRow In dt.Rows
                Dim iUserID As Integer = -1
                Dim sUserName As String = ""
                Dim iBadgeID As Integer = -1
                Dim iReaderMode As Integer = -1
                Dim bSuccessful As Boolean = False
                Dim iReaderID As Integer = -1
                Dim iDoor As Integer = -1
                Dim sTimeStamp As String = ""
                Dim iFromZone As Integer = -1
                Dim iToZone As Integer = -1
                Dim sXmlEtype As String = ""
                iCount2 += 1

                Dim dDateTime As Date = Ralvaria.Utilities.modGeneral.NullToDate(row("timestamp"))
                If (dMinDateforThis < dDateTime Or bDoingFullSync) Then
                    ' The owner tag has its leading nulls removed so it matches the stored
                    ' badge_no values used in the lookup.
                    Dim sTagNo As String = Ralvaria.Utilities.modByteFunctions.ShaveNullOffFrontOfHexString(Ralvaria.Utilities.modGeneral.NullToString(row("ownertag")))

                    ' If no badge matches, the user and badge stay -1 and the row is still saved
                    ' with the raw tag.
                    Dim dtUserBadgeInfo As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL("SELECT b.id AS badge_id, b.badge_no AS 'BadgeNo', u.id AS user_id, (u.first_name || ' ' || u.last_name) AS 'user_name' FROM badges b LEFT JOIN users u ON b.user_id = u.id WHERE b.badge_no = '" & sTagNo.Replace("'", "''") & "' AND b.deleted_at IS NULL AND u.deleted_at IS NULL LIMIT 1", currConn, currTrans, sError)
                    If dtUserBadgeInfo IsNot Nothing AndAlso dtUserBadgeInfo.Rows.Count > 0 Then
                        iUserID = Ralvaria.Utilities.modGeneral.NullToInteger(dtUserBadgeInfo.Rows(0)("user_id"))
                        sUserName = Ralvaria.Utilities.modGeneral.NullToString(dtUserBadgeInfo.Rows(0)("user_name"))
                        iBadgeID = Ralvaria.Utilities.modGeneral.NullToInteger(dtUserBadgeInfo.Rows(0)("badge_id"))
                    End If

                    'get reader/door data so anything past this point can be prevented
                    Dim dtReaderDoorInfo As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL("SELECT r.id AS reader_id, r.name AS 'Reader_Name', r.rfid_entry_mode, d.id AS door_id, d.name AS 'door_name', d.zone_1_id, d.zone_2_id, z1.name as 'zone_1_name', z2.name as 'zone_2_name', rf.id AS rfid_id FROM readers r LEFT JOIN doors d ON r.door_id = d.id LEFT JOIN rfid_readers rf ON r.rfid_reader_id = rf.id LEFT JOIN zones z1 ON d.zone_1_id = z1.id LEFT JOIN zones z2 ON d.zone_2_id = z2.id WHERE r.[rfid_reader_id] IS NOT NULL AND r.rfid_reader_id = " & iID & " AND r.deleted_at IS NULL LIMIT 1", currConn, currTrans, sError)
                    If dtReaderDoorInfo IsNot Nothing AndAlso dtReaderDoorInfo.Rows.Count > 0 Then
                        iReaderID = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("reader_id"))
                        Dim sReader As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("Reader_Name"))
                        iDoor = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("door_id"))
                        Dim sDoor As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("door_name"))
                        iReaderMode = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("rfid_entry_mode"))

                        ' Only mode 0 reverses the zones; every other mode, including 3 and 4,
                        ' goes from zone 1 to zone 2. No muster save is made here.
                        Select Case iReaderMode
                            Case 1
                                iFromZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_1_id"))
                                iToZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_2_id"))
                                Dim sZone1 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_1_name"))
                                Dim sZone2 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_2_name"))
                            Case 0 'exit only case
                                iFromZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_2_id"))
                                iToZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_1_id"))
                                Dim sZone1 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_1_name"))
                                Dim sZone2 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_2_name"))
                            Case Else  'entry only case
                                iFromZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_1_id"))
                                iToZone = Ralvaria.Utilities.modGeneral.NullToInteger(dtReaderDoorInfo.Rows(0)("zone_2_id"))
                                Dim sZone1 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_1_name"))
                                Dim sZone2 As String = Ralvaria.Utilities.modGeneral.NullToString(dtReaderDoorInfo.Rows(0)("zone_2_name"))
                        End Select
                    End If

                    Dim dtUpdate As Date = dDateTime
                    ' The local log time is converted to UTC text in the same format SaveActivity
                    ' builds.
                    sTimeStamp = Format(dtUpdate.ToUniversalTime, "yyyy-MM-dd HH:mm:ss.FFFFFFF")

                    ' Only the exact etype text "Granted access" counts as success. The etype text
                    ' is also saved as the activity message.
                    If Ralvaria.Utilities.modGeneral.NullToString(row("etype"), "") = "Granted access" Then
                        bSuccessful = True
                    Else
                        bSuccessful = False
                    End If

                    sXmlEtype = Ralvaria.Utilities.modGeneral.NullToString(row("etype"))

                    Dim newBadgeActModel As Ralvaria.Models.ActivityData = Nothing
                    bSuccess = m_serviceHost.SaveEntryActivity(iUserID, sUserName, iBadgeID, sTagNo, bSuccessful, iReaderID, iDoor, sTimeStamp, iFromZone, iToZone, newBadgeActModel, sXmlEtype, -1, 1, "", "", currConn, currTrans, sError, "", "", "", -1)

                    ' A failed row does not stop the loop. Because bSuccess is reassigned for each
                    ' row, the return value reflects the last row saved unless an exception
                    ' occurs.
                    If bSuccess = False Then
                        sError &= vbNewLine & "Failed to save entry activity for " & iBadgeID
                    ElseIf Not sError.StartsWith("Duplicate") Then
                        ActivitiesToAdd.Add(newBadgeActModel)
                    End If
                End If
            Next
            ' Listeners are told about the activities after the commit runs.
            If currTrans IsNot Nothing Then currTrans.Commit()
        Catch ex As Exception
            ' After a rollback the collected models are cleared, so no event announces rows that
            ' were not committed.
            If currTrans IsNot Nothing Then currTrans.Rollback()
            ActivitiesToAdd.Clear()
            bSuccess = False
            sError &= vbNewLine & "Handled Exception: " & ex.Message
            AddToAppSpecificDatabaseLog(sError, Ralvaria.Utilities.Logging.LOG_TYPE.ERR, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID)
        Finally
            If currTrans IsNot Nothing Then
                currTrans.Dispose()
                currTrans = Nothing
            End If

            If currConn IsNot Nothing Then
                If (currConn.State = ConnectionState.Open) Then
                    currConn.Close()
                End If
                currConn.Dispose()
                currConn = Nothing
            End If
        End Try

        ' The event is raised after the connection has been closed, so listeners see only
        ' committed rows.
        If ActivitiesToAdd.Count > 0 Then RaiseLogDownloaded(ActivitiesToAdd)
        Return bSuccess
    End Function

    ''' <summary>
    ''' Handler for the manager's SetPersonelToMatch event. It builds the list of UHF badges
    ''' permitted at RFID readers and pushes it to the reader threads.
    ''' </summary>
    Private Sub SendPersonelToRFIDManager() 'RFID
        'get all personel, get who has an rfid reader in their group right at repop of the table? or at connection

        'OK so we need two things: badge, rawbadgedata, badgeid, name, company name, and groupid (2 settings)

        Dim sErr As String = ""
        ' One row is returned for each badge, group and reader combination, so a badge permitted
        ' at several readers or through several groups appears several times. Expired, invalid or
        ' deleted badges, users, group links and readers are excluded.
        Dim sSelectPersonel As String = "SELECT u.first_name, u.last_name, b.raw_badge_data, b.badge_no, b.[facility_code], b.[id] AS 'badge_id', c.name AS 'company_name', gu.group_id AS 'group_id', gr.[reader_id], rf.id AS 'rfid_id', t.is_uhf " &
                "FROM badges b " &
                "INNER JOIN users u ON b.user_id = u.id " &
                "INNER JOIN badge_types t ON b.badge_type_id = t.id " &
                " LEFT JOIN companies c ON c.id = u.company_id " &
                "INNER JOIN groups_users gu ON gu.user_id = u.id " &
                "INNER JOIN groups_readers gr ON gr.[group_id] = gu.group_id " &
                "INNER JOIN readers r ON r.[id] = gr.reader_id " &
                "INNER JOIN rfid_readers rf ON rf.id = r.[rfid_reader_id] " &
                "WHERE u.deleted_at Is NULL AND b.deleted_at IS NULL AND t.is_uhf <> 0 " &
                    "AND (b.expiration_date > NOW() OR b.expiration_date IS NULL OR b.expiration_date = '') " &
                    "AND (u.end_date > NOW() OR u.end_date IS NULL OR u.end_date = '') " &
                    "AND gr.deleted_at IS NULL AND gu.deleted_at IS NULL AND (b.invalid IS NULL OR b.invalid = '') " &
                    " AND r.deleted_at IS NULL AND rf.deleted_at IS NULL"


        Dim lsPersonel As New List(Of Ralvaria.RFID.modRFIDHelpers.RFIDUserInfo)
        Dim dt As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL(sSelectPersonel, sErr:=sErr)
        If dt IsNot Nothing Then
            For Each dr As DataRow In dt.Rows
                ' RFIDUserInfo is a structure, so Nothing here gives it default field values
                ' before they are filled in.
                Dim ri As Ralvaria.RFID.modRFIDHelpers.RFIDUserInfo = Nothing
                ri.sBadge = Ralvaria.Utilities.modGeneral.NullToString(dr("badge_no"))
                ri.sRawBadgeData = Ralvaria.Utilities.modGeneral.NullToString(dr("raw_badge_data"))
                ri.iBadge = Ralvaria.Utilities.modGeneral.NullToInteger(dr("badge_id"))
                ri.sFirstName = Ralvaria.Utilities.modGeneral.NullToString(dr("first_name"))
                ri.sLastName = Ralvaria.Utilities.modGeneral.NullToString(dr("last_name"))
                ri.sCompanyName = Ralvaria.Utilities.modGeneral.NullToString(dr("company_name"))
                ri.iGroupId = Ralvaria.Utilities.modGeneral.NullToInteger(dr("group_id"))
                ri.iRFIDReaderId = Ralvaria.Utilities.modGeneral.NullToInteger(dr("rfid_id"))
                ri.bIsUHF = Ralvaria.Utilities.modGeneral.NullToBoolean(dr("is_uhf"))

                ' The facility code is read as hexadecimal. Empty text gives 1. Text that parses
                ' as a negative decimal number is replaced by "1". For example, "1F" gives 31,
                ' "10" gives 16 and "-5" gives 1. Text that is not valid hex makes Convert.ToInt32
                ' throw.
                Dim sFacilityCodenoSpaces As String = Ralvaria.Utilities.modGeneral.NullToString(dr("facility_code"))
                If sFacilityCodenoSpaces.Trim <> "" Then
                    Dim TestFcNegative As Integer = 0
                    If Integer.TryParse(sFacilityCodenoSpaces, TestFcNegative) Then
                        If TestFcNegative < 0 Then
                            sFacilityCodenoSpaces = "1"
                        End If
                    End If
                    ri.iFacilityCode = Convert.ToInt32(sFacilityCodenoSpaces, 16)
                Else
                    ri.iFacilityCode = 1
                End If
                lsPersonel.Add(ri)
            Next

            ' The list is sent only if a manager still exists. A failed query (Nothing) sends
            ' nothing at all, not even an empty list.
            If Me.m_ManagementClass IsNot Nothing Then
                m_ManagementClass.NotifyReaderThreadsToUpdatePersonel(lsPersonel)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the saved memory image for a Freedom board, or a new zero-filled 131072-byte buffer
    ''' when no stored image exists. iLastByteRead is written only when stored memory is found, so
    ''' otherwise the caller's value is kept.
    ''' </summary>
    Private Function GetByteArrayForFreedom(iReaderId As Integer, ByRef iLastByteRead As Integer) As Byte()
        Dim sSql As String = "SELECT memory, last_byte_read FROM freedom_memory WHERE rfid_reader_id = " & iReaderId & " AND deleted_at IS NULL"
        Dim baDefaultMemoryBoard As Byte() = New Byte(131071) {}
        Dim sErr As String = ""
        Dim dt As DataTable = Ralvaria.DatabaseSync.modDatabase.GetDataTableBySQL(sSql, sErr:=sErr)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            If dt.Rows(0)("memory") IsNot DBNull.Value Then
                baDefaultMemoryBoard = CType(dt.Rows(0)("memory"), Byte())
                ' last_byte_read is converted implicitly to Integer; a null value here would fail
                ' the conversion.
                iLastByteRead = dt.Rows(0)("last_byte_read")
            End If
        End If
        Return baDefaultMemoryBoard
    End Function

    ''' <summary>
    ''' Callback the manager calls to persist a board's memory. It derives header values from the
    ''' memory itself, updates or inserts the freedom_memory row, and raises FreedomBoardUpdated
    ''' only when the write succeeds.
    ''' </summary>
    Public Sub SaveFreedomMemory(iRFIDReaderId As Integer, baMemory As Byte(), iLastByteRead As Integer)
        Dim sErr As String = ""

        'update badges_on_board, badge_length
        Dim iBadgesOnboard As Integer = BitConverter.ToInt32(baMemory, 5)
        Dim iBadgeLength As Integer = Convert.ToInt32(baMemory(0))

        Dim sColumns As New List(Of String)
        Dim values As New List(Of Object)
        sColumns.Add("updated_at")
        values.Add(Ralvaria.DatabaseSync.modDatabase.UtcNowForDBInsert)
        sColumns.Add("memory")
        values.Add(baMemory)

        sColumns.Add("badges_on_board")
        values.Add(iBadgesOnboard)
        sColumns.Add("badge_length")
        values.Add(iBadgeLength)
        sColumns.Add("last_byte_read")
        values.Add(iLastByteRead)

        Dim lUpdated As Integer = 0
        ' The row is updated first. lUpdated receives the number of rows affected, which decides
        ' whether an insert follows.
        Dim bDoUpdate As Boolean = Ralvaria.DatabaseSync.modDatabase.UpdateRecord(sColumns, values, "freedom_memory", Ralvaria.DatabaseSync.modDatabase.g_sConn, "WHERE rfid_reader_id = " & iRFIDReaderId, lUpdated, , , sErr, True)

        ' No existing row means this board has never been saved. The same column lists are
        ' extended with created_at and rfid_reader_id and inserted, which gives update-or-insert
        ' behaviour.
        If lUpdated = 0 Then
            sColumns.Add("created_at")
            values.Add(Ralvaria.DatabaseSync.modDatabase.UtcNowForDBInsert)
            sColumns.Add("rfid_reader_id")
            values.Add(iRFIDReaderId)
            bDoUpdate = Ralvaria.DatabaseSync.modDatabase.InsertRecord(sColumns, values, "freedom_memory", Ralvaria.DatabaseSync.modDatabase.g_sConn, 0, , , sErr, True)
        End If

        ' A failed update or insert is only logged; listeners are not told, and the board's
        ' displayed values stay as they were.
        If bDoUpdate = False Then
            AddToAppSpecificDatabaseLog("Failed to save Freedom Memory (RFID Reader " & iRFIDReaderId & "): " & sErr, Ralvaria.Utilities.Logging.LOG_TYPE.ERR, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID)
        Else
            RaiseFreedomBoardUpdated(iRFIDReaderId, iBadgesOnboard, iBadgeLength, iLastByteRead)
        End If

    End Sub


    ''' <summary>
    ''' Handler for TagScannedThroughDoor. Unlike ProcessManagementLoopLog, it does no duplicate
    ''' filtering and no location check, so every scan given to it goes to SaveActivity.
    ''' </summary>
    Private Sub ProcessManagementLoopLogTrend(lRaToUse As List(Of RecentActivity))
        Dim sErr As String = ""
        Dim lsDataForAppsManifest As New List(Of Ralvaria.Models.ActivityData)
        Dim dtAdded As New List(Of Ralvaria.Utilities.Logging.LogEntry)
        Dim lsDataForUserLastZone As New List(Of Ralvaria.Models.UserLastZoneData)
        Try
            If lRaToUse IsNot Nothing AndAlso lRaToUse.Count > 0 Then
                For Each ra2 As RecentActivity In lRaToUse
                    Dim actModel As Ralvaria.Models.ActivityData = Nothing
                    Dim ulzEntry As Ralvaria.Models.UserLastZoneData = Nothing
                    ' Starts as False, and the result is sorted by actModel alone: any returned
                    ' model is announced, whatever the flag says.
                    Dim bActivitySaved As Boolean = False
                    actModel = SaveActivity(ra2, ulzEntry, dtAdded, sErr, bActivitySaved)
                    If actModel IsNot Nothing Then
                        lsDataForAppsManifest.Add(actModel)
                    ElseIf ulzEntry IsNot Nothing Then
                        lsDataForUserLastZone.Add(ulzEntry)
                    Else
                        'an activity whose map is not enabled or whose zones are not in the same group as any reader
                        dtAdded.Add(New Ralvaria.Utilities.Logging.LogEntry(Ralvaria.Utilities.Logging.LOG_TYPE.WARN, "Activity was not saved: " & sErr, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID))
                    End If
                Next
            End If

        Catch ex As Exception
            ' An exception stops the loop; entries collected before it are still raised below, and
            ' GetExceptionText supplies the logged detail.
            sErr &= vbNewLine & "Error In ProcessManagementLoopLogTrend: " & Ralvaria.Utilities.modGeneral.GetExceptionText(ex)
            AddToAppSpecificDatabaseLog(sErr, Ralvaria.Utilities.Logging.LOG_TYPE.ERR, Ralvaria.Utilities.Logging.LOG_SOURCE.RFID)
        End Try
        ' Events are raised after the Try block, in the same order as ProcessManagementLoopLog:
        ' activities, last-zone updates, then warnings.
        If lsDataForAppsManifest.Count > 0 Then RaiseLogDownloaded(lsDataForAppsManifest)
        If lsDataForUserLastZone.Count > 0 Then RaiseUserLastZoneChanged(lsDataForUserLastZone)
        If dtAdded.Count > 0 Then RaiseServerLogEvent(dtAdded)
    End Sub

End Class
