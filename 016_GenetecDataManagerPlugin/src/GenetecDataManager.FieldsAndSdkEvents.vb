' Holds the settings and state of the Genetec data manager and turns Genetec SDK activity into
' records for the local database. Entity add, remove and invalidate notifications and cardholder
' access-granted events are wrapped as serializable events. These go either to the message queue
' or straight to the database. ProcessMessageQueueSoftwareEventList later deserializes queued
' messages, and ProcessLocalSoftwareEvent dispatches each one by list type to the mapping
' routines. GenetecMapHistoricalActivity separately maps one historical activity row to a badge
' activity or an occupancy update by looking up users, badges, doors and readers by external id.
' Logon events start or stop the event listener, and a logoff not requested through
' m_bManualLogOff triggers a new logon.
Imports DataManagerBase
Imports Genetec.Sdk
Imports Genetec.Sdk.Queries
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports RestSharp
Imports RestSharp.Serializers
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Threading
Imports System.Collections.ObjectModel
Imports Genetec.Sdk.Entities
Imports XPressEntry
Imports System.Data.Common

Partial Public Class GenetecDataManager
    Inherits cBaseDataManager


    ''' <summary>
    ''' Server address and credentials that SDKLoggedOff reuses to log back on after a logoff that
    ''' was not requested.
    ''' </summary>
    Private m_sServerIP As String = "localhost"
    Private m_sLogin As String = "admin"
    Private m_sPassword As String = ""
    Private m_sRIOServerIP As String = ""
    Private m_sRIOLogin As String = "admin"
    Private m_sRIOPassword As String = ""
    Private m_sRioCookie As String = ""
    Private m_iRIOReaderTimeout As Integer = 0
    Private m_bAcceptUntrustedCert As Boolean = False
    Private m_bDownloadRelatedData As Boolean = True
    Private m_bRIOEnabled As Boolean = True
    Private m_bModifyPeopleCount As Boolean = False

    ''' <summary>
    ''' Set before an intentional logoff so SDKLoggedOff skips re-authentication; that logoff clears
    ''' it again, so each intentional logoff needs it set anew.
    ''' </summary>
    Private m_bManualLogOff As Boolean = False

    Private m_sCardholderEvent As String = ""
    Private m_sCredentialEvent As String = ""
    Private m_sCardholderEventDenied As String = ""
    Private m_sCredentialEventDenied As String = ""
    Private m_sAreaEvent As String = ""

    Private m_iCardNumStartBit As Integer = 0
    Private m_iCardNumBitLength As Integer = 0
    Private m_iFCStartBit As Integer = 0
    Private m_iFCBitLength As Integer = 0

    Private m_iCardholderEventID As Integer = -1
    Private m_iCredentialEventID As Integer = -1
    Private m_iCardholderEventDeniedID As Integer = -1
    Private m_iCredentialEventDeniedID As Integer = -1
    Private m_iAreaEventID As Integer = -1

    ''' <summary>
    ''' Each of these three flags filters one entity type in SoftwareUpdateEventHandler; when a flag
    ''' is False, updates of that type produce no event.
    ''' </summary>
    Private m_bCardholderEvents As Boolean = True
    Private m_bCredentialEvents As Boolean = True
    Private m_bAccessRuleEvents As Boolean = True
    Private m_bCustomCardFormat As Boolean = False

    ''' <summary>
    ''' Starts one day before construction time, in UTC.
    ''' </summary>
    Private m_dtLastActivitySync As DateTime = DateTime.UtcNow.AddDays(-1)
    Private m_iMinNumHours As Integer = 4

    ''' <summary>
    ''' When set and m_bActivitiesFromDM is not, access grants update the user's current zone
    ''' instead of creating badge activities; EventReceivedHandler also listens when only this flag
    ''' is set.
    ''' </summary>
    Private m_bUpdateCardholderOccupancy As Boolean = True

    Private m_sAllDoorsOnline As Boolean = False
    Private m_sGenetecDoorList As String = ""

    Private m_bUseRawData As Boolean = False

    Private m_iPageSize As Integer = 10000

    ''' <summary>
    ''' Read by SDKLoggedOn: the event listener is restarted on logon only while this is True.
    ''' </summary>
    Private m_bWatchingTables As Boolean = False
    Private m_bLoadingEntities As Boolean = False

    ''' <summary>
    ''' Filled by SDKLogonFailed with the failure code and exception texts of the most recent failed
    ''' logon.
    ''' </summary>
    Private m_sLogonError As String = ""

    Private m_getStatusLock As Object = New Object

    Private m_SendCustomEvent As Boolean = False

    Private htSerializers As Hashtable = New Hashtable()

    Private m_bKillThread As Boolean = False
    Private m_bThreadDone As Boolean = False

    ''' <summary>
    ''' Maps one historical activity row to a BadgeActivityData or a UserLastZoneData, or returns
    ''' Nothing. Nothing comes back when the event is not an access grant, the user, badge or door
    ''' is not found, a matching record already exists, or neither output mode is set.
    ''' dtLastActivitydate is raised only once a door has matched and no existing record caused a
    ''' skip. All queries run on the caller's connection and transaction.
    ''' </summary>
    Private Function GenetecMapHistoricalActivity(ByVal rActivity As DataRow, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef dtLastActivitydate As DateTime) As BaseData
        Dim sErr As String = ""
        Dim cnt As BaseData = Nothing

        ' Every column is read with a direct cast, so a DBNull in any of them throws to the
        ' caller.
        Dim dtTimestamp As DateTime = CDate(rActivity("Timestamp"))
        Dim etType As EventType = CType(rActivity("EventType"), Genetec.Sdk.EventType)
        Dim gUnitGuid As Guid = CType(rActivity("UnitGuid"), System.Guid)
        Dim gDeviceGuid As Guid = CType(rActivity("DeviceGuid"), System.Guid)
        Dim gAreaGuid As Guid = CType(rActivity("APGuid"), System.Guid)
        Dim gSourceGuid As Guid = CType(rActivity("SourceGuid"), System.Guid)
        Dim gCredentialGuid As Guid = CType(rActivity("CredentialGuid"), System.Guid)
        Dim gCardholderGuid As Guid = CType(rActivity("CardholderGuid"), System.Guid)
        Dim gOtherGuid As Guid = CType(rActivity("Credential2Guid"), System.Guid)
        Dim sTimeZone As String = CType(rActivity("TimeZone"), String)
        Dim iOccurrencePeriod As Integer = CType(rActivity("OccurrencePeriod"), Integer)
        Dim gAccessPointGroupGuid As Guid = CType(rActivity("AccessPointGroupGuid"), Guid)

        Dim iEmpID As Integer = -1
        Dim sEmpNum As String = ""
        Dim iUserID As Integer = -1
        Dim sUserName As String = ""

        Dim iReaderID As Integer = -1
        Dim iExitReaderID As Integer = -1
        Dim iZoneStartID As Integer = -1
        Dim iZoneEndID As Integer = -1
        Dim iDoorID As Integer = -1

        ' Only the two access-granted event types are mapped; every other type returns Nothing at
        ' the outer Else.
        If etType = EventType.CardAccessGranted Or etType = EventType.CardholderAccessGranted Then
            'Need to get the userid for this occurrence
            'Can get this with the badge id ([credential id]) and external id ([CardholderGuid])
            Dim params1 As New List(Of DbParameter)
            ' External ids are stored with the plugin's prefix, so both Genetec guids are prefixed
            ' before being matched against badges.external_id and users.external_id.
            params1.Add(g_dbConn.NewDbParameter("credential_external", DbType.String, (GetExternalIDPrefix() + gCredentialGuid.ToString())))
            params1.Add(g_dbConn.NewDbParameter("user_external", DbType.String, (GetExternalIDPrefix() + gCardholderGuid.ToString())))
            ' The WHERE conditions on b leave only users with a matching, non-deleted badge, so
            ' the LEFT JOIN returns rows only where a badge exists. Only the first row is used.
            Dim sSQL As String = "SELECT b.badge_no, b.id as badge_id, u.id as user_id, " +
                        "u.last_name || ', ' || u.first_name AS user_name " +
                        "FROM users u LEFT JOIN badges b ON b.user_id = u.id " +
                        "WHERE b.external_id=@credential_external" +
                        " AND u.external_id=@user_external" +
                        " AND u.deleted_at IS NULL AND b.deleted_at IS NULL"
            Dim tmp As DataTable = g_dbConn.GetDataTableBySQL(sSQL, params1, conn, trans, sErr)
            If tmp IsNot Nothing Then 'ok
                If tmp.Rows.Count > 0 Then
                    Dim iBadgeID As Integer = CType(tmp.Rows(0).Item("badge_id"), Integer)
                    Dim sBadgeNum As String = CType(tmp.Rows(0).Item("badge_no"), String)
                    iUserID = CType(tmp.Rows(0).Item("user_id"), Integer)
                    sUserName = CType(tmp.Rows(0).Item("user_name"), String)

                    'Now we need to get the source
                    'Get the door
                    'From the door get the Access Points Entities
                    Dim params As New List(Of DbParameter)
                    params.Add(g_dbConn.NewDbParameter("external", DbType.String, (GetExternalIDPrefix() + gSourceGuid.ToString())))

                    ' Finds the door whose entry or exit reader carries the event's source guid as
                    ' its external id; if several doors match, only the first row is used.
                    Dim sSQL2 As String = "SELECT " +
                                    "d.id as door_id, d.zone_1_id, d.zone_2_id, d.external_entry_reader_id, d.external_exit_reader_id, " +
                                    "rExit.external_id as exit_external, rEntry.external_id as entry_external, rExit.id as exit_id, rEntry.id as entry_id " +
                                    "FROM doors d LEFT JOIN readers rExit ON d.external_exit_reader_id = rExit.id " +
                                    "LEFT JOIN readers rEntry ON d.external_entry_reader_id = rEntry.id " +
                                    "WHERE (rExit.external_id = @external Or rEntry.external_id = @external)"
                    Dim tmp2 As DataTable = g_dbConn.GetDataTableBySQL(sSQL2, params, conn, trans, sErr)
                    If tmp2 IsNot Nothing Then
                        If tmp2.Rows.Count > 0 Then
                            iDoorID = NullToInteger(tmp2.Rows(0).Item("door_id"), -1)
                            ' The matched side decides the direction. A read at the exit reader
                            ' moves the user from zone 2 to zone 1, and a read at the entry reader
                            ' moves them from zone 1 to zone 2. iExitReaderID holds whichever
                            ' reader matched. For example, a match on entry_external with
                            ' zone_1_id 5 and zone_2_id 8 gives start zone 5 and end zone 8.
                            If NullToString(tmp2.Rows(0).Item("exit_external"), "") = GetExternalIDPrefix() + gSourceGuid.ToString() Then
                                iExitReaderID = NullToInteger(tmp2.Rows(0).Item("exit_id"), -1)
                                iZoneStartID = NullToInteger(tmp2.Rows(0).Item("zone_2_id"), -1)
                                iZoneEndID = NullToInteger(tmp2.Rows(0).Item("zone_1_id"), -1)
                            ElseIf NullToString(tmp2.Rows(0).Item("entry_external"), "") = GetExternalIDPrefix() + gSourceGuid.ToString() Then
                                iExitReaderID = NullToInteger(tmp2.Rows(0).Item("entry_id"), -1)
                                iZoneStartID = NullToInteger(tmp2.Rows(0).Item("zone_1_id"), -1)
                                iZoneEndID = NullToInteger(tmp2.Rows(0).Item("zone_2_id"), -1)
                            Else
                                Return Nothing 'Not on our doors
                            End If

                            ' When both modes are enabled, badge-activity mode wins and no
                            ' occupancy update is produced.
                            If m_bActivitiesFromDM Then
                                'Check to see if the activity already exists
                                Dim params3 As New List(Of DbParameter)
                                params3.Add(g_dbConn.NewDbParameter("user_id", DbType.Int32, iUserID))
                                params3.Add(g_dbConn.NewDbParameter("reader_id", DbType.Int32, iExitReaderID))
                                ' Both bounds are strict, so an existing activity for the same
                                ' user and reader counts only if it lies within one second either
                                ' side. For 10:00:00.000, a stored 10:00:00.999 matches and
                                ' 10:00:01.000 does not.
                                params3.Add(g_dbConn.NewDbParameter("timestamp_before", DbType.DateTime, dtTimestamp.AddSeconds(-1)))
                                params3.Add(g_dbConn.NewDbParameter("timestamp_after", DbType.DateTime, dtTimestamp.AddSeconds(+1)))

                                Dim sSQL3 As String = "SELECT id FROM badge_activities WHERE " +
                                    "user_id=@user_id AND reader_id=@reader_id AND " +
                                    "timestamp>@timestamp_before AND timestamp<@timestamp_after " +
                                    "LIMIT 1" 'just need at least 1

                                ' A failed duplicate query returns Nothing and is not treated as a
                                ' duplicate, so the activity is still created.
                                Dim tmp3 As DataTable = g_dbConn.GetDataTableBySQL(sSQL3, params3, conn, trans, sErr)
                                If tmp3 IsNot Nothing Then
                                    If tmp3.Rows.Count > 0 Then
                                        Return Nothing
                                    End If
                                End If

                                Dim ent1 As BadgeActivityData = New BadgeActivityData
                                ent1.badge_id = iBadgeID
                                ent1.badge_no = sBadgeNum
                                ent1.user_id = iUserID
                                ent1.user_name = sUserName
                                ent1.door_id = iDoorID
                                ent1.reader_id = iExitReaderID
                                ent1.zone_end_id = iZoneEndID
                                ent1.zone_start_id = iZoneStartID

                                ent1.timestamp = dtTimestamp
                                ent1.notes = "External Access Granted"
                                ent1.entry_granted = True

                                ' The external id joins the prefixed credential guid and the event
                                ' time. FFF drops trailing zero digits of the milliseconds, so
                                ' 10:00:00.500 is written as 10:00:00.5.
                                ent1.external_id = GetExternalIDPrefix() + gCredentialGuid.ToString + "_" + Format(dtTimestamp, "yyyy-MM-dd HH:mm:ss.FFF")
                                cnt = ent1
                            ElseIf m_bUpdateCardholderOccupancy Then
                                'Need to update the occupancy
                                'First check to see if we already have a later event for this cardholder
                                Dim params2 As New List(Of DbParameter)
                                params2.Add(g_dbConn.NewDbParameter("user_id", DbType.Int32, iUserID))
                                ' A current_zone_timestamp later than one second before this event
                                ' suppresses the update: this event itself, or a newer one.
                                params2.Add(g_dbConn.NewDbParameter("timestamp_before", DbType.DateTime, dtTimestamp.AddSeconds(-1)))

                                Dim sSQL2b As String = "select id from user_occupancy where id=@user_id AND " +
                                    "current_zone_timestamp>@timestamp_before " +
                                    "LIMIT 1"

                                ' As in the duplicate check above, a failed query does not block
                                ' the update.
                                Dim tmp2b As DataTable = g_dbConn.GetDataTableBySQL(sSQL2b, params2, conn, trans, sErr)
                                If tmp2b IsNot Nothing Then
                                    If tmp2b.Rows.Count > 0 Then
                                        Return Nothing
                                    End If
                                End If

                                ' The user's new zone is the end zone of the traversal, both
                                ' timestamps take the event time, and the record is keyed by the
                                ' prefixed cardholder guid.
                                Dim ent1 As New UserLastZoneData
                                ent1.current_zone_id = iZoneEndID
                                ent1.current_zone_timestamp = dtTimestamp
                                ent1.last_seen_timestamp = dtTimestamp
                                ent1.external_id = GetExternalIDPrefix() + gCardholderGuid.ToString
                                cnt = ent1
                            End If 'no occupancy

                            ' Reached only after a door matched and no existing record caused a
                            ' skip, including when neither mode is set and cnt is still Nothing.
                            If dtTimestamp > dtLastActivitydate Then
                                dtLastActivitydate = dtTimestamp
                            End If

                            Return cnt


                        Else
                            Return Nothing
                        End If
                    End If
                End If
            Else
                ' Only a failed user query is logged; a user or badge that simply is not found
                ' falls through to the final Return with Nothing.
                If tmp Is Nothing Then
                    RaiseLoggedEvent("Failed to get User from DB: " + sErr, LOG_TYPE.ERR)
                End If
                Return Nothing
            End If
        Else
            Return Nothing
        End If
        ' Reached when the user query finds no rows or the door query fails; cnt is still Nothing
        ' here.
        Return cnt
    End Function

    ''' <summary>
    ''' Returns the reader name up to the colon, minus the one character just before it; "Door A :
    ''' In" has its colon at index 7 and yields "Door A". A name with no colon, or with the colon at
    ''' index 0, makes Substring throw, and the empty string is returned.
    ''' </summary>
    Private Function getDoorNameFromReader(ByVal sReaderName As String) As String
        Dim sDoorName As String = ""
        Try
            sDoorName = sReaderName.Substring(0, sReaderName.IndexOf(":") - 1)
        Catch ex As Exception

        End Try
        Return sDoorName
    End Function

    ''' <summary>
    ''' Prepares the Genetec SDK assemblies before the SDK engine is created; console output appears
    ''' only when running interactively.
    ''' </summary>
    Public Sub New()
        If Environment.UserInteractive Then
            Console.WriteLine("Genetec Initialization")
        End If
        'Add the handler to resolve the right Genetec SDK version
        Dim sdkPath As String = SdkAssemblyLoader.GetSdkLocation()
        ' Folder of the executing plugin assembly, used as the SDK location when the loader
        ' reports none.
        Dim exeName As String = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        If Environment.UserInteractive Then
            Console.WriteLine("Genetec Pluging looking for SDK in folder: " + sdkPath)
        End If

        Environment.SetEnvironmentVariable("GSC_SDK", sdkPath)

        ' If the loader reports no SDK location, the plugin's own folder is used instead and
        ' GSC_SDK is overwritten with it.
        If String.IsNullOrEmpty(sdkPath) Then
            sdkPath = exeName
            Environment.SetEnvironmentVariable("GSC_SDK", sdkPath)
        End If
        ' The loader is started and the resolve handler registered before the Engine is created
        ' below, with GSC_SDK already pointing at the chosen folder.
        SdkAssemblyLoader.Start()
        'Add the handler to resolve the right Genetec SDK version
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf OnAssemblyResolve
        'End adding assmebly resolve
        _sdk = New Engine()
    End Sub

    ' https://www.genetec.com/Documentation_KC/SDK/5.3/ch02s03s10_SDKEventsMonitoringTheLogonStatus.htm
    Private Sub SDKLoggedOn(ByVal sender As Object, ByVal e As LoggedOnEventArgs) Handles _sdk.LoggedOn
        RaiseLoggedEvent("Genetec SDK Logged On", LOG_TYPE.DATA2)

        'Start up the event listners
        If m_bWatchingTables Then
            ' SDKLoggedOff stops the listeners on every logoff; they come back here only if
            ' m_bWatchingTables says tables are being watched.
            Me.StartEventListener()
        End If
    End Sub

    Private Sub SDKLoggedOff(ByVal sender As Object, ByVal e As LoggedOffEventArgs) Handles _sdk.LoggedOff
        RaiseLoggedEvent("Genetec SDK Logged Off", LOG_TYPE.DATA2)

        'Shut down the event listers
        Me.StopEventListener()
        ' A requested logoff consumes the flag once. Any other logoff sets ConnectionRetry to -1
        ' and begins a new logon with the stored server and credentials, and the outcome arrives
        ' through SDKLoggedOn or SDKLogonFailed.
        If m_bManualLogOff Then
            m_bManualLogOff = False
        Else 'forced logoff.  Try to re-authenticate
            _sdk.ConnectionRetry = -1
            _sdk.ClientCertificate = "YOUR_CLIENT_CERTIFICATE"
            _sdk.BeginLogOn(m_sServerIP, m_sLogin, m_sPassword)
        End If

    End Sub

    Private Sub SDKLogonFailed(ByVal sender As Object, ByVal e As LogonFailedEventArgs) Handles _sdk.LogonFailed
        ' m_sLogonError is replaced on each failure. The exception texts follow the failure code
        ' directly, and only one level of inner exception is included.
        m_sLogonError = "FailureCode:" + e.FailureCode.ToString

        If e.SdkException IsNot Nothing Then
            m_sLogonError += "SdkException: " + GetExceptionText(e.SdkException, 15) + vbCrLf
            If e.SdkException.InnerException IsNot Nothing Then
                m_sLogonError += "SdkException.InnerException: " + GetExceptionText(e.SdkException.InnerException, 15) + vbCrLf
            End If
        End If

        ' The formatted message is logged only when present; the failure code and server name
        ' below are always logged.
        If Not String.IsNullOrEmpty(e.FormattedErrorMessage) Then
            RaiseLoggedEvent("Genetec SDK Logon Failed Error Message:" + e.FormattedErrorMessage, LOG_TYPE.ERR)
        End If

        RaiseLoggedEvent("Genetec SDK Logon Failed:" + e.FailureCode.ToString() + vbCrLf + e.ServerName.ToString(), LOG_TYPE.ERR)
    End Sub

    Private Sub SDKUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs) Handles _sdk.UnhandledException
        Try
            ' ExceptionObject need not be an Exception; TryCast then passes Nothing to
            ' GetExceptionText, and any error raised while formatting is logged by the Catch
            ' instead.
            RaiseLoggedEvent("Genetec SDK UnhandledException:" + GetExceptionText(TryCast(e.ExceptionObject, Exception), 25), LOG_TYPE.ERR)
        Catch ex As Exception
            RaiseLoggedEvent("Genetec SDK UnhandledException Error in cast:" + GetExceptionText(ex, 25), LOG_TYPE.ERR)
        End Try
        'Hard to do anything with the unhandled exceptions.
    End Sub

    ''' <summary>
    ''' Left empty; logon transitions are acted on only through LoggedOn, LoggedOff and LogonFailed.
    ''' </summary>
    Private Sub SDKLogonStatusChanged(ByVal sender As Object, ByVal e As LogonStatusChangedEventArgs) Handles _sdk.LogonStatusChanged
    End Sub

    ''' <summary>
    ''' Added and invalidated entities are both sent as add-or-update, while removed entities pass
    ''' False, which becomes the remove flag downstream.
    ''' </summary>
    Private Sub EntitiesAddedEventHandler(ByVal sender As Object, ByVal e As EntitiesAddedEventArgs)
        SoftwareUpdateEventHandler(sender, e.Entities, True)
    End Sub

    Private Sub EntitiesRemovedEventHandler(ByVal sender As Object, ByVal e As EntitiesRemovedEventArgs)
        SoftwareUpdateEventHandler(sender, e.Entities, False)
    End Sub

    Private Sub EntitiesInvalidatedEventHandler(ByVal sender As Object, ByVal e As EntitiesInvalidatedEventArgs)
        SoftwareUpdateEventHandler(sender, e.Entities, True)
    End Sub

    ''' <summary>
    ''' Groups one SDK entity notification into cardholder, credential and access-rule guids, wraps
    ''' each guid as a GenetecMSMQEvent under its list type, and sends the batch to the message
    ''' queue or the database.
    ''' </summary>
    Private Sub SoftwareUpdateEventHandler(ByVal sender As Object, ByVal lst As ReadOnlyCollection(Of EntityUpdateInfo), ByVal bAddOrUpdate As Boolean)
        'Buliding Lists to process so we can create a single msg for cadholder's, access rules and thier cards
        Dim lCardholders As New List(Of Guid)
        Dim lCardholderCard As New List(Of Guid)
        Dim lAccessRules As New List(Of Guid)
        Dim lDelAccessRules As New List(Of Guid)

        Dim lGenetecObjects As New List(Of GenetecMSMQEvent)
        For Each update As EntityUpdateInfo In lst
            ' The ElseIf chain puts each update into at most one list. Visitors are treated as
            ' cardholders, and other entity types are ignored.
            If m_bCardholderEvents AndAlso (update.EntityType = EntityType.Cardholder Or update.EntityType = EntityType.Visitor) Then
                lCardholders.Add(update.EntityGuid)
            ElseIf m_bCredentialEvents AndAlso update.EntityType = EntityType.Credential Then
                lCardholderCard.Add(update.EntityGuid)
            ElseIf m_bAccessRuleEvents AndAlso update.EntityType = EntityType.AccessRule Then
                lAccessRules.Add(update.EntityGuid)
            End If
        Next

        Dim sError As String = ""
        If lCardholders.Count > 0 Then
            For Each gClass As Guid In lCardholders
                lGenetecObjects.Add(New GenetecMSMQEvent(New SerializableEntitySWEvent(gClass, bAddOrUpdate), LISTS.USERDATA_AND_BADGES, bAddOrUpdate))
            Next
        End If

        If lCardholderCard.Count > 0 Then
            For Each gClass As Guid In lCardholderCard
                lGenetecObjects.Add(New GenetecMSMQEvent(New SerializableEntitySWEvent(gClass, bAddOrUpdate), LISTS.BADGEKEYPADS, bAddOrUpdate))
            Next
        End If

        If lAccessRules.Count > 0 Then
            For Each gClass As Guid In lAccessRules
                ' Each access-rule event also carries the cardholder and credential guids
                ' collected from the same notification.
                lGenetecObjects.Add(New GenetecMSMQEvent(New SerializableAccessLevelEntitySWEvent(gClass, bAddOrUpdate, lCardholders, lCardholderCard), LISTS.GROUPS, bAddOrUpdate))
            Next
        End If

        ' With the queue enabled, the whole batch goes in one call, and a failure drops all of it.
        ' Otherwise each event is written separately, and a failure is logged while the rest
        ' continue. An empty batch writes nothing on either path.
        If m_bEnableMSMQ AndAlso lGenetecObjects.Count > 0 Then
            If Not InsertSoftwareEventObjectsIntoMessageQueue(lGenetecObjects, sError, False) Then
                RaiseLoggedEvent("Failed to insert software event into queue- " + sError, LOG_TYPE.ERR)
                Exit Sub
            End If
        Else
            For Each ev As GenetecMSMQEvent In lGenetecObjects
                ' The remove flag is the inverse of bAddOrUpdate, and the entity guid is passed as
                ' its key.
                If Not InsertSoftwareEventObjectIntoDatabase(ev.o, ev.lType, Not bAddOrUpdate, sError, ev.o.guid.ToString(), False) Then
                    RaiseLoggedEvent("Failed to insert software event into database- " + sError, LOG_TYPE.ERR)
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Runs only when either output mode is on. Of the events passing the zone-occupancy exclusion,
    ''' only CardholderAccessGranted is forwarded. It is wrapped with the event's source guid as a
    ''' TRANSACTIONS event for the queue or the database, and is later mapped by GenetecMapActivity
    ''' through ProcessLocalSoftwareEvent.
    ''' </summary>
    Private Sub EventReceivedHandler(ByVal sender As Object, ByVal e As EventReceivedEventArgs)
        If m_bActivitiesFromDM Or m_bUpdateCardholderOccupancy Then
            If e.EventType <> EventType.ZoneOccupancy AndAlso e.EventType <> EventType.ZoneOccupancyUpdate AndAlso e.EventType <> EventType.ZoneOccupancyAdditionChange AndAlso e.EventType <> EventType.ZoneOccupancyModification AndAlso e.EventType <> EventType.ZoneOccupancyModificationChange Then
                If e.EventType = EventType.CardholderAccessGranted Then
                    RaiseLoggedEvent("CardholderAccessGranted EventReceivedEvent: " + e.EventType.ToString + vbCrLf + Now.ToLongTimeString, LOG_TYPE.DATA4)
                    'We want to process this event and tracking the movements of Badges
                    'This event doesn't have all the info we want (just the cardholder (user) and unit (reader) guids
                    'So, send this activity to the monitor service for later processing...

                    Dim ev As Events.Cardholder.CardholderAccessGrantedEvent = CType(e.Event, Genetec.Sdk.Events.Cardholder.CardholderAccessGrantedEvent)
                    Dim sErrMsg As String = ""
                    Dim sa As New SerializableActivitySWEvent(ev, e.SourceGuid)
                    If m_bEnableMSMQ Then
                        If Not InsertSoftwareEventObjectIntoMessageQueue(New GenetecMSMQEvent(sa, LISTS.TRANSACTIONS, False), sErrMsg, False) Then
                            RaiseLoggedEvent("Failed to insert activity into event queue.  Error- " + sErrMsg, LOG_TYPE.ERR)
                        End If
                    Else
                        If Not InsertSoftwareEventObjectIntoDatabase(sa, LISTS.TRANSACTIONS, False, sErrMsg, e.SourceGuid.ToString, False) Then
                            RaiseLoggedEvent("Failed to insert activity into event queue.  Error- " + sErrMsg, LOG_TYPE.ERR)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' obj must be the serialized string taken from the queue. The message's list type, payload and
    ''' remove flag are passed unchanged to ProcessLocalSoftwareEvent, together with the caller's
    ''' connection and transaction.
    ''' </summary>
    Public Overrides Function ProcessMessageQueueSoftwareEventList(ByVal obj As Object, ByRef lst As List(Of BaseData), ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        'Convert back to the message object
        Dim oMSMQ As GenetecMSMQEvent = DeserializeSoftwareEventMSMQ(CType(obj, String))
        Dim l As LISTS = oMSMQ.lType
        Dim oSerData As Object = oMSMQ.o
        Dim bRemove As Boolean = oMSMQ.bRemoveEvent

        Return ProcessLocalSoftwareEvent(oSerData, l, lst, bRemove, sErr, conn, trans)
    End Function

    ''' <summary>
    ''' Dispatches one software event by list type and appends any resulting records to lBaseData.
    ''' TRANSACTIONS yields at most one record from GenetecMapActivity, while the entity handlers
    ''' append their own. CARDHOLDERGROUPS and any other list type do nothing and return False.
    ''' </summary>
    Public Function ProcessLocalSoftwareEvent(ByVal obj As Object, ByVal lType As LISTS, ByRef lBaseData As List(Of BaseData), ByVal bRemoveEvent As Boolean, ByRef sErr As String, ByVal conn As DbConnection, ByVal trans As DbTransaction) As Boolean
        Dim bRet As Boolean = False
        ' This cast is outside the Try, so an object that is not a SerializableSWEvent throws to
        ' the caller instead of returning False.
        Dim SerializableEvent As SerializableSWEvent = CType(obj, SerializableSWEvent)
        Dim cnt As BaseData = Nothing

        Try
            Select Case lType
                Case LISTS.TRANSACTIONS 'Cardholder Move Immediate Event
                    bRet = GenetecMapActivity(CType(SerializableEvent, SerializableActivitySWEvent), cnt, conn, trans)
                    If cnt IsNot Nothing Then
                        lBaseData.Add(cnt)
                    End If
                Case LISTS.USERDATA_AND_BADGES 'Cardholder (contractor) Event
                    RaiseLoggedEvent("Cardholder Event with GUID: " + SerializableEvent.guid.ToString, LOG_TYPE.DATA3)
                    bRet = GenetecProcessCardholderSoftwareEvent(CType(SerializableEvent, SerializableEntitySWEvent), lBaseData, conn, trans)
                Case LISTS.BADGEKEYPADS 'Credential Event
                    RaiseLoggedEvent("Credential Event with GUID: " + SerializableEvent.guid.ToString, LOG_TYPE.DATA3)
                    bRet = HandleCardSoftwareEvent(CType(SerializableEvent, SerializableEntitySWEvent), lBaseData, conn, trans)
                Case LISTS.GROUPS 'Access Rule Event
                    RaiseLoggedEvent("Access Rule Event with GUID: " + SerializableEvent.guid.ToString, LOG_TYPE.DATA3)
                    bRet = HandleAccessRuleEvent(CType(SerializableEvent, SerializableAccessLevelEntitySWEvent), lBaseData, conn, trans)
                Case LISTS.CARDHOLDERGROUPS 'Access Rule Event On the Fly obsolete

            End Select
        Catch ex As Exception
            ' Any exception from a handler returns False with the full exception text in sErr,
            ' while only the exception message is logged.
            bRet = False
            RaiseLoggedEvent("Failed to process software event: " + ex.Message, LOG_TYPE.ERR)
            sErr = GetExceptionText(ex, 25)
        End Try
        Return bRet
    End Function

End Class
