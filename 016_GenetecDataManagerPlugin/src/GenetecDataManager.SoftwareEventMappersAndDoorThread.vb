' Turns Genetec software events into BaseData records for the data manager, and runs a background
' loop that keeps RIO devices marked online. The event handlers find local rows through g_dbConn,
' keyed by GetExternalIDPrefix() plus the Genetec GUID. They return either new or changed records,
' or deletion markers whose deleted_at is set to UtcNow. The door thread and KillDoorOnlineThread
' coordinate through two shared flags. The thread clears m_bThreadDone when it starts and sets it
' when it leaves its loop. The stopper sets m_bKillThread and then waits for m_bThreadDone before
' it falls back to Abort.
Imports DataManagerBase
Imports Genetec.Sdk
Imports Genetec.Sdk.Entities
Imports Genetec.Sdk.Queries
Imports RestSharp
Imports XPressEntry
Imports System.Data.Common
Imports System.Net.Mail
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Utilities.CSV_Util
Imports System.Collections.Concurrent
Partial Public Class GenetecDataManager
    Inherits DataManagerBase.cBaseDataManager

    ''' <summary>
    ''' Maps an access-granted activity to a BadgeActivityData when m_bActivitiesFromDM is set, or
    ''' else to a UserLastZoneData when m_bUpdateCardholderOccupancy is set. Returning True with bd
    ''' set to Nothing means the event was deliberately skipped: no user, a duplicate, no door, or
    ''' no badge row. Returning False means the mapping failed or no reader matched. With no
    ''' credential GUIDs, or with neither flag set, bd is left unchanged and False is returned.
    ''' </summary>
    Private Function GenetecMapActivity(ByVal se As SerializableActivitySWEvent, ByRef bd As BaseData, Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As DbTransaction = Nothing) As Boolean
        Dim bCreatedConnection As Boolean = False
        Dim sErr As String = ""
        Dim bStartedTransaction As Boolean = False
        Dim sSQL As String = ""
        Dim dtEvent As DateTime
        Dim DBParams As List(Of System.Data.Common.DbParameter)

        Dim iUserID As Integer = -1
        Dim iEntryReaderID As Integer = -1
        Dim iExitReaderID As Integer = -1
        Dim iDoorID As Integer = -1
        Dim iZone1ID As Integer = -1
        Dim iZone2ID As Integer = -1

        Dim iZoneStartID As Integer = -1
        Dim iZoneEndID As Integer = -1
        Dim iReaderID As Integer = -1
        Dim bSuccess As Boolean = False

        Try
            ' Only the first credential GUID is used, both here and in the badge query below.
            If se.lCredentialsGuids.Count > 0 Then
                ' A caller may pass its own connection and transaction. Otherwise this function
                ' opens both and owns them, committing at the end and disposing them in Finally.
                ' The early Return paths skip the commit, but Finally still disposes the
                ' transaction and closes the connection.
                If conn Is Nothing Then
                    conn = g_dbConn.CreateDbConnection()
                    conn.Open()
                    bStartedTransaction = True
                    trans = conn.BeginTransaction()
                End If

                ' Resolves the user from the badges table using the prefixed credential GUID. A
                ' missing or null value becomes -1.
                iUserID = NullToInteger(g_dbConn.GetFieldFromField(GetExternalIDPrefix() & se.lCredentialsGuids(0).ToString(), "badges", "user_id", "", conn, trans), -1)

                If iUserID < 1 Then
                    RaiseLoggedEvent("Failed to find user for software Event.  Credential Guid=" & se.lCredentialsGuids(0).ToString, LOG_TYPE.ERR)
                    bd = Nothing
                    Return True
                End If

                ' Keeps the clock value but drops the DateTimeKind, so the value is bound to the
                ' SQL parameters as it stands.
                dtEvent = DateTime.SpecifyKind(se.dtTimestamp, DateTimeKind.Unspecified)
                ' Duplicate checks use an open two-second window. For example, an event at
                ' 10:00:05 matches stored timestamps strictly between 10:00:04 and 10:00:06, and
                ' any match makes the event a skip.
                If m_bUpdateCardholderOccupancy = True Then
                    Dim oParams As New List(Of System.Data.Common.DbParameter)
                    oParams.Add(g_dbConn.NewDbParameter("user_id", DbType.Int32, iUserID))
                    oParams.Add(g_dbConn.NewDbParameter("timestamp_before", DbType.DateTime, dtEvent.AddSeconds(-1)))
                    oParams.Add(g_dbConn.NewDbParameter("timestamp_after", DbType.DateTime, dtEvent.AddSeconds(1)))

                    ' A positive scalar means an occupancy row for this id already carries a zone
                    ' timestamp inside the window, so the occupancy is already current.
                    If g_dbConn.ExecuteScalarQuery("select id from user_occupancy where id=@user_id AND current_zone_timestamp>@timestamp_before AND current_zone_timestamp<@timestamp_after", oParams, , conn, trans, sErr) > 0 Then
                        bd = Nothing
                        Return True
                    End If
                Else
                    If m_bActivitiesFromDM = True Then
                        DBParams = New List(Of System.Data.Common.DbParameter)
                        DBParams.Add(g_dbConn.NewDbParameter("user_id", DbType.Int32, iUserID))
                        DBParams.Add(g_dbConn.NewDbParameter("timestamp_before", DbType.DateTime, dtEvent.AddSeconds(-1)))
                        DBParams.Add(g_dbConn.NewDbParameter("timestamp_after", DbType.DateTime, dtEvent.AddSeconds(1)))

                        ' Skips the event if this user already has a badge activity inside the
                        ' two-second window.
                        If g_dbConn.ExecuteScalarQuery("select id from badge_activities where user_id=@user_id AND timestamp>@timestamp_before AND timestamp<@timestamp_after", DBParams, , conn, trans, sErr) > 0 Then
                            bd = Nothing
                            Return True
                        End If

                        If g_dbConn.ExecuteScalarQuery("select id from badge_activities where timestamp = '" & dtEvent.ToLongTimeString & "'") > 0 Then
                            bd = Nothing
                            Return True
                        End If
                    End If
                End If

                ' Resets the door and zone ids so that only values read from the door query below
                ' can be used.
                iZoneStartID = -1
                iZoneEndID = -1
                iReaderID = -1
                iDoorID = -1
                DBParams = New List(Of System.Data.Common.DbParameter)
                DBParams.Add(g_dbConn.NewDbParameter("external", DbType.String, GetExternalIDPrefix() & se.AccessPointGuid))
                ' One row joins each door to its entry and exit readers. The WHERE clause matches
                ' the access point GUID against either reader, and only the first matching row is
                ' read.
                Dim sColumnsDoor As String = "SELECT d.id as door_id, d.zone_1_id, d.zone_2_id, d.external_entry_reader_id, d.external_exit_reader_id, rExit.external_id as exit_external, rEntry.external_id as entry_external, rExit.id as exit_id, rEntry.id as entry_id "
                Dim sFromWhereDoor As String = "FROM doors d LEFT JOIN readers rExit ON d.external_exit_reader_id = rExit.id LEFT JOIN readers rEntry ON d.external_entry_reader_id = rEntry.id WHERE (rExit.external_id = @external Or rEntry.external_id = @external)"
                Dim dtReader As DataTable = g_dbConn.GetDataTableBySQL(sColumnsDoor & sFromWhereDoor, DBParams, conn, trans, sErr)
                ' A query failure (a Nothing table) is logged, while no matching door is skipped
                ' silently. Both return True, so neither case is retried as a failure.
                If Not dtReader Is Nothing Then
                    If dtReader.Rows.Count > 0 Then
                        iDoorID = NullToInteger(dtReader.Rows(0)("door_id"), -1)
                        ' An exit reader means travel from zone 2 to zone 1, and an entry reader
                        ' means zone 1 to zone 2. If neither column equals the access point's
                        ' external id, iReaderID stays -1, no data is built and the function returns
                        ' False.
                        If NullToString(dtReader.Rows(0)("exit_external"), "") = GetExternalIDPrefix() & se.AccessPointGuid Then
                            iReaderID = NullToInteger(dtReader.Rows(0)("exit_id"), -1)
                            iZoneStartID = NullToInteger(dtReader.Rows(0)("zone_2_id"), -1)
                            iZoneEndID = NullToInteger(dtReader.Rows(0)("zone_1_id"), -1)
                        ElseIf NullToString(dtReader.Rows(0)("entry_external"), "") = GetExternalIDPrefix() & se.AccessPointGuid Then
                            iReaderID = NullToInteger(dtReader.Rows(0)("entry_id"), -1)
                            iZoneStartID = NullToInteger(dtReader.Rows(0)("zone_1_id"), -1)
                            iZoneEndID = NullToInteger(dtReader.Rows(0)("zone_2_id"), -1)
                        End If
                    Else
                        bd = Nothing
                        Return True
                    End If
                Else
                    RaiseLoggedEvent("Failed to get door from access point guid: " & sErr & vbCrLf & "Access Point GUID:" & se.AccessPointGuid.ToString, LOG_TYPE.ERR)
                    bd = Nothing
                    Return True
                End If
                ' Reached only when the access point matched one of the door's readers; otherwise
                ' bSuccess stays False.
                If iReaderID > 0 Then
                    DBParams = New List(Of System.Data.Common.DbParameter)
                    DBParams.Add(g_dbConn.NewDbParameter("external", DbType.String, GetExternalIDPrefix() & se.lCredentialsGuids(0).ToString))
                    ' Loads the badge and its owner for the same credential, leaving out
                    ' soft-deleted badges and users. The name is built as "Last, First" through
                    ' SQL string concatenation.
                    Dim sQuery As String = "SELECT b.id as badge_id, b.badge_no, u.id as user_id, u.last_name || ', ' || u.first_name as name, u.external_id as user_external " _
                        & "FROM badges b LEFT JOIN users u ON u.id = b.user_id WHERE b.external_id = @external AND b.deleted_at IS NULL AND u.deleted_at IS NULL "
                    Dim dtBadge As DataTable = g_dbConn.GetDataTableBySQL(sQuery, DBParams, conn, trans, sErr)
                    ' Unlike the other skips, a failed badge query returns False, while a missing
                    ' badge row returns True.
                    If Not dtBadge Is Nothing Then
                        If dtBadge.Rows.Count > 0 Then
                            Dim iBadgeID As Integer = NullToInteger(dtBadge.Rows(0)("badge_id"), -1)
                            Dim sBadgeNo As String = NullToString(dtBadge.Rows(0)("badge_no"), "")
                            Dim sUserName As String = NullToString(dtBadge.Rows(0)("name"), "")
                            Dim sUserExternal As String = RemoveDMPrefix(NullToString(dtBadge.Rows(0)("user_external"), ""))

                            ' The DM-activity mode takes precedence. When both flags are set, an
                            ' activity is produced and no occupancy record is built.
                            If m_bActivitiesFromDM = True Then
                                Dim baNewActivity As New BadgeActivityData
                                baNewActivity.timestamp = dtEvent
                                baNewActivity.badge_id = iBadgeID
                                baNewActivity.badge_no = sBadgeNo
                                baNewActivity.user_id = iUserID
                                baNewActivity.user_name = sUserName
                                baNewActivity.entry_granted = True
                                baNewActivity.door_id = iDoorID
                                baNewActivity.reader_id = iReaderID
                                baNewActivity.zone_end_id = iZoneEndID
                                ' A missing destination zone is stored as -1 and flagged so that
                                ' the occupancy update is not applied.
                                If baNewActivity.zone_end_id <= 0 Then
                                    baNewActivity.zone_end_id = -1
                                    baNewActivity.ignore_occupancy_update = True
                                End If
                                baNewActivity.zone_start_id = iZoneStartID
                                baNewActivity.notes = "External Access Granted"
                                ' The external id combines the credential GUID with the event time
                                ' down to fractions of a second, so each activity from one
                                ' credential gets its own key.
                                baNewActivity.external_id = GetExternalIDPrefix() & se.lCredentialsGuids(0).ToString & "_" & Format(dtEvent, "yyyy-MM-dd HH:mm:ss.FFF")

                                bd = baNewActivity
                                bSuccess = True
                            Else
                                If m_bUpdateCardholderOccupancy = True Then
                                    ' An occupancy record is only produced when a destination zone
                                    ' is known. Without one, bd is Nothing but bSuccess is still
                                    ' True.
                                    If iZoneEndID > 0 Then
                                        Dim ulCardholderOcupancy As New UserLastZoneData
                                        ' The stored user external id is passed through
                                        ' RemoveDMPrefix and then prefixed with
                                        ' GetExternalIDPrefix to key the occupancy record.
                                        ulCardholderOcupancy.external_id = GetExternalIDPrefix() & sUserExternal
                                        ulCardholderOcupancy.current_zone_id = iZoneEndID
                                        ulCardholderOcupancy.current_zone_timestamp = dtEvent
                                        ulCardholderOcupancy.last_seen_timestamp = dtEvent
                                        bd = ulCardholderOcupancy
                                    Else
                                        bd = Nothing
                                    End If
                                    bSuccess = True
                                End If
                            End If
                        Else
                            RaiseLoggedEvent("User not found in genetec Activity", LOG_TYPE.ERR)
                            bd = Nothing
                            Return True
                        End If
                    Else
                        RaiseLoggedEvent("Failed to get user data from activity: " & sErr, LOG_TYPE.WARN)
                        bd = Nothing
                        Return False
                    End If
                End If
            End If

            If bStartedTransaction Then
                trans.Commit()
            End If

        Catch ex As Exception
            ' A transaction is rolled back only when this function opened it. A transaction
            ' supplied by the caller is left for the caller to handle.
            If bStartedTransaction = True AndAlso trans IsNot Nothing Then
                trans.Rollback()
            End If
            RaiseLoggedEvent("Error mapping activity from software event: " & ex.Message, LOG_TYPE.WARN)
            bd = Nothing
            Return False
        Finally
            ' conn and trans are ByVal, so setting them to Nothing affects only the local copies,
            ' never the caller's objects.
            If bStartedTransaction = True Then
                If Not trans Is Nothing Then
                    trans.Dispose()
                    trans = Nothing
                End If
                If Not conn Is Nothing Then
                    If conn.State <> ConnectionState.Closed Then
                        conn.Close()
                    End If
                    conn.Dispose()
                    conn = Nothing
                End If
            End If
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Handles a cardholder change. An add or update is delegated to GenetecUpdateUsersFromList,
    ''' and a removal is expanded into deletion markers for the user, its group memberships and its
    ''' pictures. lDataReturned must already exist, because results are appended to it.
    ''' </summary>
    Private Function GenetecProcessCardholderSoftwareEvent(ByVal se As SerializableEntitySWEvent, ByRef lDataReturned As List(Of BaseData), ByVal conn As DbConnection, ByVal trans As DbTransaction) As Boolean
        Dim bSuccess As Boolean = False
        Dim sSQL As String = ""
        Dim sErr As String = ""
        Dim sqlTask As String

        If se Is Nothing Then
            RaiseLoggedEvent("Failed to map Cardholder.  Cardholder is nothing.", LOG_TYPE.WARN)
            Return False
        End If
        If se.bAddOrUpdate = True Then
            ' Custom field values are read through the system configuration entity's
            ' CustomFieldService and passed on to the user update.
            Dim customService = CType(_sdk.GetEntity(Genetec.Sdk.Entities.SystemConfiguration.SystemConfigurationGuid), Genetec.Sdk.Entities.SystemConfiguration).CustomFieldService
            Dim lUserGuids As New List(Of Guid)
            lUserGuids.Add(se.guid)
            Dim lUsersToAdd As New List(Of BaseData)
            Dim lUsersToUpdate As New List(Of BaseData)
            Dim lUsersToDelete As New List(Of BaseData)
            Dim lExtentionUsersToAdd As New List(Of BaseData)
            Dim lExtentionUsersToUpdate As New List(Of BaseData)
            ' The list holds the single cardholder GUID from the event. Results come back through
            ' five separate lists that are filled by reference.
            bSuccess = GenetecUpdateUsersFromList(lUserGuids, customService, False, lUsersToAdd, lUsersToUpdate, lUsersToDelete, lExtentionUsersToAdd, lExtentionUsersToUpdate, True, conn, trans)
            ' Lists are appended in a fixed order: user adds, extension adds, user updates, user
            ' deletes, then extension updates. Nothing is appended when the update call reports
            ' failure.
            If bSuccess = True Then
                If Not lUsersToAdd Is Nothing AndAlso lUsersToAdd.Count > 0 Then
                    lDataReturned.AddRange(lUsersToAdd)
                End If
                If Not lExtentionUsersToAdd Is Nothing AndAlso lExtentionUsersToAdd.Count > 0 Then
                    lDataReturned.AddRange(lExtentionUsersToAdd)
                End If
                If Not lUsersToUpdate Is Nothing AndAlso lUsersToUpdate.Count > 0 Then
                    lDataReturned.AddRange(lUsersToUpdate)
                End If
                If Not lUsersToDelete Is Nothing AndAlso lUsersToDelete.Count > 0 Then
                    lDataReturned.AddRange(lUsersToDelete)
                End If
                If Not lExtentionUsersToUpdate Is Nothing AndAlso lExtentionUsersToUpdate.Count > 0 Then
                    lDataReturned.AddRange(lExtentionUsersToUpdate)
                End If
            End If
        Else 'Not light
            Dim lGroupUsers As New List(Of BaseData)
            Dim lPictures As New List(Of BaseData)

            ' The user deletion marker is keyed by the prefixed cardholder GUID and timestamped in
            ' UTC.
            Dim udelete As New UserData
            udelete.external_id = GetExternalIDPrefix() & se.guid.ToString
            udelete.deleted_at = System.DateTime.UtcNow
            lDataReturned.Add(udelete)

            Dim groupUserParams As New List(Of System.Data.Common.DbParameter)
            groupUserParams.Add(g_dbConn.NewDbParameter("external", DbType.String, GetExternalIDPrefix() & se.guid.ToString))
            ' Group memberships are found through external_data, which holds the prefixed
            ' cardholder GUID. Each membership is then deleted by its own external_id.
            sqlTask = "SELECT external_id FROM groups_users where external_id IS NOT NULL AND external_data = @external"
            Dim dtGroupUsers As DataTable = g_dbConn.GetDataTableBySQL(sqlTask, groupUserParams, conn, trans, sErr)
            Dim groupUserRows As DataRowCollection = Nothing
            ' A failed query returns Nothing and simply adds no markers; sErr is not checked, and
            ' bSuccess is still set to True.
            If dtGroupUsers IsNot Nothing Then
                groupUserRows = dtGroupUsers.Rows
            End If
            If groupUserRows IsNot Nothing AndAlso groupUserRows.Count > 0 Then
                For Each row As DataRow In groupUserRows
                    Dim g2d As New GroupUserData
                    g2d.external_id = row("external_id")
                    g2d.deleted_at = System.DateTime.UtcNow
                    lDataReturned.Add(g2d)
                Next
            End If
            Dim pdelete As PictureData
            Dim pictureParams As New List(Of System.Data.Common.DbParameter)
            pictureParams.Add(g_dbConn.NewDbParameter("external", DbType.String, GetExternalIDPrefix() & se.guid.ToString))
            ' Pictures share the cardholder's prefixed GUID as their external_id, so this query
            ' finds the cardholder's own picture rows.
            sqlTask = "SELECT external_id FROM pictures where external_id IS NOT NULL AND external_id = @external"
            Dim dtPictures As DataTable = g_dbConn.GetDataTableBySQL(sqlTask, pictureParams, conn, trans, sErr)
            Dim pictureIds As DataRowCollection = Nothing
            If dtPictures IsNot Nothing Then
                pictureIds = dtPictures.Rows
            End If
            If pictureIds IsNot Nothing AndAlso pictureIds.Count > 0 Then
                For Each row As DataRow In pictureIds
                    pdelete = New PictureData
                    pdelete.external_id = row("external_id")
                    pdelete.deleted_at = System.DateTime.UtcNow
                    lDataReturned.Add(pdelete)
                Next
            End If
            bSuccess = True
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' Handles a credential change. An add or update runs the generic table updater against
    ''' "badges" with GenetecMapBadge as the mapper, and a removal emits one BadgeData deletion
    ''' marker for the credential GUID.
    ''' </summary>
    Private Function HandleCardSoftwareEvent(ByVal se As SerializableEntitySWEvent, ByRef lDataReturned As List(Of BaseData), ByVal conn As DbConnection, ByVal trans As DbTransaction) As Boolean
        Dim bSuccess As Boolean = False
        If se Is Nothing Then
            RaiseLoggedEvent("Failed to map Card.  Card is nothing.", LOG_TYPE.WARN)
            Return False
        End If
        Dim lGuids As New List(Of Guid)
        lGuids.Add(se.guid)
        If se.bAddOrUpdate Then
            ' The updater receives lDataReturned directly, so its output is appended without an
            ' intermediate list.
            bSuccess = UpdateGenericGenetecTableFromListOfEntityGuids(EntityType.Credential, lGuids, "badges", Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf GenetecMapBadge, Nothing, AddressOf RaiseBadgesUpdated, AddressOf RaiseBadgesRemoved, False, True, lDataReturned, conn, trans)
        Else
            ' lGuids only ever holds se.guid, so exactly one marker is produced.
            Dim lBadges As New List(Of BaseData)
            For Each gGuid As Guid In lGuids
                Dim dData As New BadgeData
                dData.external_id = GetExternalIDPrefix() & gGuid.ToString
                dData.deleted_at = System.DateTime.UtcNow
                lBadges.Add(dData)
            Next
            If lBadges.Count > 0 Then
                lDataReturned.AddRange(lBadges)
            End If
            bSuccess = True
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' Handles an access rule change. When cardholder GUIDs are given, only those memberships are
    ''' added or removed. Without them, every group-user row for the rule is refreshed, and a
    ''' removal emits deletion markers for each GUID in lcredentialGuids.
    ''' </summary>
    Private Function HandleAccessRuleEvent(ByVal se As SerializableAccessLevelEntitySWEvent, ByRef lDataReturned As List(Of BaseData), ByVal conn As DbConnection, ByVal trans As DbTransaction) As Boolean
        Dim bSuccess As Boolean = False
        If se Is Nothing Then
            RaiseLoggedEvent("Failed to map Cardholder.  Cardholder is nothing.", LOG_TYPE.WARN)
            Return False
        End If
        If se.bAddOrUpdate = True Then
            Dim lUsersToAdd As New List(Of BaseData)
            Dim lUsersToDelete As New List(Of BaseData)
            If se.lcardholderGuids.Count > 0 Then
                Try
                    Dim ac As Genetec.Sdk.Entities.AccessRule
                    Try
                        ' An exception mentioning "sufficient privileges" is logged and makes the
                        ' function return False. Any other exception is rethrown to the outer
                        ' Catch, which also logs it and yields False.
                        ac = CType(_sdk.GetEntity(se.guid), AccessRule)
                    Catch ex As Exception
                        If ex.Message.Contains("sufficient privileges") Then
                            RaiseLoggedEvent("Found Access Rule that Genetec User does not have access to. Skipping Guid- " & se.guid.ToString, LOG_TYPE.ERR)
                            Return False
                        End If

                        Throw ex
                    End Try
                    ' Splits the listed cardholders into memberships to add and memberships to
                    ' delete for this rule, filling both lists.
                    GenetecAddRemoveGroupUser(ac, conn, trans, se.lcardholderGuids, lUsersToAdd, lUsersToDelete)
                    If lUsersToAdd.Count > 0 Then
                        lDataReturned.AddRange(lUsersToAdd)
                    End If
                    If lUsersToDelete.Count > 0 Then
                        lDataReturned.AddRange(lUsersToDelete)
                    End If
                    bSuccess = True
                Catch ex As Exception
                    RaiseLoggedEvent("Error : " & GetExceptionText(ex), LOG_TYPE.WARN)
                    bSuccess = False
                End Try
            Else
                Dim lAccessRulesGuids As New List(Of Guid)
                lAccessRulesGuids.Add(se.guid)
                ' Refreshes the rule's groups_users rows through the generic updater with
                ' GenetecMapGroupUser. Its output goes into lUsersToAdd, which is then copied into
                ' lDataReturned.
                bSuccess = UpdateGenericGenetecTableFromListOfEntityGuids(EntityType.AccessRule, lAccessRulesGuids, "groups_users", Nothing, Nothing, Nothing, AddressOf GenetecMapGroupUser, Nothing,
                                                                          Nothing, Nothing, AddressOf RaiseGroupsUsersUpdated, AddressOf RaiseGroupsUsersRemoved, False, True, lUsersToAdd, conn, trans)
                If lUsersToAdd.Count > 0 Then
                    lDataReturned.AddRange(lUsersToAdd)
                End If
            End If
        Else
            ' Every GUID in se.lcredentialGuids becomes a GroupUserData deletion marker keyed by
            ' the prefixed GUID.
            Dim lGroupsUsers As New List(Of BaseData)
            For Each gGuid As Guid In se.lcredentialGuids
                Dim dData As New GroupUserData
                dData.external_id = GetExternalIDPrefix() & gGuid.ToString
                dData.deleted_at = System.DateTime.UtcNow()
                lGroupsUsers.Add(dData)
            Next
            If lGroupsUsers.Count > 0 Then
                lDataReturned.AddRange(lGroupsUsers)
            End If
            bSuccess = True
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' Stops the RIO online thread and returns True when the thread was never started.
    ''' </summary>
    Private Function KillDoorOnlineThread() As Boolean
        Dim bSuccess As Boolean = False
        If Not m_AuthThread Is Nothing Then
            Try
                ' The flag is polled every 5 ms until i passes 1000. That is 1001 sleeps, or
                ' roughly five seconds, before Abort is used as a fallback.
                m_bKillThread = True
                Dim i As Integer = 0
                Do
                    If m_bThreadDone = True Then
                        Exit Do
                    End If
                    System.Threading.Thread.Sleep(5)
                    i += 1
                Loop While i <= 1000
                If m_bThreadDone = False Then
                    m_AuthThread.Abort()
                End If
                ' Clearing the reference marks the thread as stopped for later calls, even after
                ' an Abort.
                m_AuthThread = Nothing
                bSuccess = True
            Catch ex As Exception
                bSuccess = False
                RaiseLoggedEvent("Failed to stop the Auth Thread- " & ex.Message, LOG_TYPE.WARN)
            End Try
        Else
            bSuccess = True
        End If


        Return bSuccess
    End Function

    ''' <summary>
    ''' Each pass authenticates with RIO when RIO is enabled, marks the devices online and posts the
    ''' drop-offline timer, and then waits before the next pass. RIO errors do not end the loop;
    ''' only m_bKillThread does.
    ''' </summary>
    Private Sub DoorOnlineThread()

        m_bThreadDone = False
        ' The wait runs i + 1 one-second sleeps. For example, an m_iRIOReaderTimeout of 5 gives i
        ' = 240, or 241 seconds between passes.
        Dim i As Integer = m_iRIOReaderTimeout * 48
        Do
            If m_bRIOEnabled = True Then
                Dim sToken = ""
                If RIOGetAuth(sToken, False) = True Then
                    SetRIODevicesOnline()
                    PostRIODropOfflineTimer()
                Else
                    RaiseLoggedEvent("Rio auth failed from Auth Thread", LOG_TYPE.WARN)
                End If
            End If
            For p As Integer = 0 To i
                System.Threading.Thread.Sleep(1000)
                ' The kill flag is checked after every one-second sleep, so a stop request is
                ' noticed within about a second. KillDoorOnlineThread waits for that through
                ' m_bThreadDone.
                If m_bKillThread = True Then
                    Exit For
                End If
            Next
            If m_bKillThread = True Then
                Exit Do
            End If

        Loop
        ' Set only after the loop exits, which lets KillDoorOnlineThread tell a clean exit from a
        ' thread it has to abort.
        m_bThreadDone = True
    End Sub

End Class
