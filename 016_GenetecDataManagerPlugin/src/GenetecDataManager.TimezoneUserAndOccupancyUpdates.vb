' Pulls access-control data from the Genetec SDK and hands it on as BaseData records through
' Raise…Updated, Raise…Removed and Raise…Added events. Each step queries entities or activity,
' maps each row with a GenetecMap… method, and, where deletions are tracked, hands the full mapped
' list to GetDeletedRecords. RunPartialUpdate chains the group, reader, zone, door, timezone,
' group-reader and group-user steps, each gated on the earlier results. UpdateOccupancy builds its
' door list from the local doors table through g_dbConn. It reads door activity since the
' m_dtLastActivitySync watermark and advances it after a run that produced activity.
' GetCardholdersAccessRules compares a cardholder's current access rules with a stored list and
' fills add and remove lists for the groups_users table.
Imports Genetec.Sdk
Imports Ralvaria.Utilities
Imports DataManagerBase
Imports Ralvaria.Models
Imports Ralvaria.Utilities.Logging
Imports System.Security

Partial Public Class GenetecDataManager
    Inherits cBaseDataManager

    ''' <summary>
    ''' Update data that may change often like timezones and timezone_intervals
    ''' </summary>
    ''' <param name="sErr"></param>
    Private Function UpdateTimezonesAndTimezoneIntervals(ByRef sErr As String) As Boolean

        ' bResult turns False only when an exception escapes the outer Try; a failure on one
        ' schedule only clears bIsMappingOK, so the function can return True while deletion checks
        ' are skipped.
        Dim bResult As Boolean = True
        Dim bIsMappingOK As Boolean = True

        Try
            'Query specifically only schedule entities 

            Dim oResult As Genetec.Sdk.QueryCompletedEventArgs = Nothing

            Dim lstTimezones As New List(Of BaseData)
            Dim lstTimeZoneIntervals As New List(Of BaseData)


            Dim lstDeleted As List(Of BaseData)

            ' Each result row is one schedule, and its first column is passed to GetEntity to load
            ' the Schedule entity.
            Dim qScheduleQuery As Queries.EntityConfigurationQuery = _sdk.ReportManager.CreateReportQuery(ReportType.EntityConfiguration)
            qScheduleQuery.EntityTypeFilter.Add(EntityType.Schedule)
            qScheduleQuery.DownloadAllRelatedData = m_bDownloadRelatedData
            oResult = qScheduleQuery.Query()

            If oResult.Success Then
                For Each oRow As System.Data.DataRow In oResult.Data.Rows
                    Try
                        Dim oSchedule As Genetec.Sdk.Entities.Schedule = _sdk.GetEntity(oRow(0))
                        ' A Nothing result does not clear bIsMappingOK, so that schedule is simply
                        ' absent from the list given to GetDeletedRecords below.
                        Dim oTimeZone As Ralvaria.Models.TimezoneData = GenetecMapTimezone(oSchedule, sErr)
                        If oTimeZone IsNot Nothing Then
                            lstTimezones.Add(oTimeZone)
                        End If
                    Catch ex As Exception
                        bIsMappingOK = False
                        RaiseLoggedEvent("Error : " & GetExceptionText(ex, 25), LOG_TYPE.LOG_ERROR)
                        Continue For
                    End Try
                Next oRow
            Else
                ' With a failed query, lstTimezones stays empty, so the interval block below is
                ' skipped as well and oResult.Data is never read.
                bIsMappingOK = False
            End If

            ' Deletions are reported only when the query succeeded and every schedule mapped without an exception.
            ' Otherwise a schedule that failed to map would be missing from lstTimezones and would
            ' look deleted.
            If bIsMappingOK Then
                lstDeleted = GetDeletedRecords("timezones", lstTimezones, True, Nothing)
                If lstDeleted.Count > 0 Then
                    RaiseTimezonesRemoved(lstDeleted)
                End If
            End If

            ' Intervals are built by walking the same query rows again rather than issuing a
            ' second query, and only when at least one timezone mapped.
            If lstTimezones.Count > 0 Then
                RaiseTimezonesUpdated(lstTimezones)
                'Now are calling the method to get timezone intervals
                For Each oRow As System.Data.DataRow In oResult.Data.Rows
                    Try
                        Dim oSchedule As Genetec.Sdk.Entities.Schedule = _sdk.GetEntity(oRow(0))
                        ' The match is on GetExternalIDPrefix() followed by the schedule Guid
                        ' string. A schedule whose timezone failed to map finds nothing and gets
                        ' no intervals.
                        Dim oExistingTimezone As Ralvaria.Models.BaseData = lstTimezones.Find(Function(p) p.external_id = GetExternalIDPrefix() & oSchedule.Guid.ToString())
                        If oExistingTimezone IsNot Nothing Then
                            ' The matched timezone's id is passed as the parent, and the method
                            ' appends its intervals straight into lstTimeZoneIntervals.
                            GenetecMapTimezoneInterval(oSchedule,
                                                         oExistingTimezone.id,
                                                         lstTimeZoneIntervals)
                        End If
                    Catch ex As Exception
                        ' An interval failure suppresses only interval deletions; timezone
                        ' deletions and the timezone update event have already been raised by this
                        ' point.
                        bIsMappingOK = False
                        RaiseLoggedEvent("Error : " & GetExceptionText(ex, 25), LOG_TYPE.LOG_ERROR)
                        Continue For
                    End Try
                Next oRow

                If bIsMappingOK Then

                    lstDeleted = GetDeletedRecords("timezone_intervals", lstTimeZoneIntervals, True, Nothing)
                    If lstDeleted.Count > 0 Then
                        RaiseTimezoneIntervalsRemoved(lstDeleted)
                    End If
                End If

                If lstTimeZoneIntervals.Count > 0 Then
                    RaiseTimezoneIntervalsUpdated(lstTimeZoneIntervals)
                End If
            End If
        Catch ex As Exception
            ' sErr is not set here; it only carries what GenetecMapTimezone wrote into it through
            ' ByRef.
            bResult = False
            bIsMappingOK = False
            RaiseLoggedEvent("Error : " & GetExceptionText(ex, 25), LOG_TYPE.LOG_ERROR)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Gets and Sends all current Real-Time data
    ''' </summary>
    ''' <param name="bFromFullUpdate"></param>
    ''' <param name="sErr"></param>
    ''' <returns></returns>
    Private Function RunPartialUpdate(ByVal bFromFullUpdate As Boolean, ByRef sErr As String) As Boolean
        Dim bResult As Boolean = True

        Try
            If bResult Then
                ' Steps run in order, and each runs only if every earlier step returned True. An
                ' exception leaves bResult False, is logged and is put into sErr.
                bResult = UpdateGenericGenetecTable(EntityType.AccessRule,
                                       "groups",
                                       Function(c) GenetecMapGroup(c),
                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                                       AddressOf RaiseGroupsUpdated,
                                       AddressOf RaiseGroupsRemoved)
            End If
            If bResult Then
                bResult = UpdateGenericGenetecTable(EntityType.AccessPoint,
                                       "readers",
                                       Function(c) GenetecMapReader(c),
                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                                       AddressOf RaiseReadersUpdated,
                                       AddressOf RaiseReadersRemoved)
            End If
            If bResult Then
                bResult = UpdateGenericGenetecTable(EntityType.Area,
                                       "zones",
                                       Function(c) GenetecMapZone(c),
                                       Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                                       AddressOf RaiseZonesUpdated,
                                       AddressOf RaiseZonesRemoved)
            End If
            ' Doors pass a mapper that takes a connection and transaction in the fourth argument,
            ' leaving the third empty, unlike groups, readers and zones.
            If bResult Then
                bResult = UpdateGenericGenetecTable(EntityType.Door,
                                "doors",
                                Nothing,
                                Function(o, conn, trans) GenetecMapDoor(o, conn, trans),
                                Nothing, Nothing, Nothing, Nothing, Nothing,
                                AddressOf RaiseDoorsUpdated,
                                AddressOf RaiseDoorsRemoved)
            End If
            ' Getting all the time zones and timezone intervals
            If Not UpdateTimezonesAndTimezoneIntervals(sErr) Then
                ' The timezone step is not gated on bResult, so it still runs after an earlier
                ' step failed; its own failure blocks the steps that follow.
                bResult = False
            End If
            ' This runs only if the timezone step above and every earlier step succeeded.
            If bResult Then
                ' AccessRule entities are queried again, this time with a
                ' connection-and-transaction mapper in the sixth argument that yields group-reader
                ' links instead of groups.
                bResult = UpdateGenericGenetecTable(EntityType.AccessRule,
                                       "groups_readers",
                                       Nothing, Nothing, Nothing,
                                       Function(r, conn, trans) GenetecMapGroupReader(r, conn, trans),
                                       Nothing, Nothing, Nothing,
                                       AddressOf RaiseGroupsReadersUpdated,
                                       AddressOf RaiseGroupsReadersRemoved)
            End If

            ' We'll do a full sync of cardholder groups to users as part of the full update
            If Not bFromFullUpdate Then
                ' When bFromFullUpdate is True this step is skipped, and the result reflects only
                ' the steps through groups_readers.
                If bResult Then
                    bResult = UpdateGenericGenetecTable(EntityType.AccessRule,
                                           "groups_users",
                                           Nothing, Nothing, Nothing,
                                           Function(r, conn, trans) GenetecMapGroupUser(r, conn, trans),
                                           Nothing, Nothing, Nothing,
                                           AddressOf RaiseGroupsUsersUpdated,
                                           AddressOf RaiseGroupsUsersRemoved)
                End If
            End If

        Catch ex As Exception
            bResult = False
            ' The exception text replaces anything the timezone step had already written into
            ' sErr.
            sErr = GetExceptionText(ex, 25)
            RaiseLoggedEvent("Error : " & sErr, LOG_TYPE.LOG_ERROR)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Runs only the reader and door steps of RunPartialUpdate, in the same order, with the door
    ''' step skipped if readers fail.
    ''' </summary>
    Public Function RunDoorAndReaderUpdate() As Boolean
        Dim bResult As Boolean = True

        Try

            If bResult Then
                bResult = UpdateGenericGenetecTable(EntityType.AccessPoint,
                                                   "readers",
                                                   Function(c) GenetecMapReader(c),
                                                   Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                                                   AddressOf RaiseReadersUpdated,
                                                   AddressOf RaiseReadersRemoved)
            End If
            If bResult Then
                bResult = UpdateGenericGenetecTable(EntityType.Door,
                                    "doors",
                                    Nothing,
                                    Function(o, conn, trans) GenetecMapDoor(o, conn, trans),
                                    Nothing, Nothing, Nothing, Nothing, Nothing,
                                    AddressOf RaiseDoorsUpdated,
                                    AddressOf RaiseDoorsRemoved)
            End If

        Catch ex As Exception
            ' The exception is neither logged nor reported back; the caller only sees False.
            bResult = False
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Collects the Guids of all Cardholder and Unit entities and passes the whole list to
    ''' GenetecUpdateUsersFromList together with the custom field service.
    ''' </summary>
    Private Function UpdateUsers(ByRef sErr As String) As Boolean
        Dim bResult As Boolean = True

        RaiseLoggedEvent("Start Update Users:  " & Now.ToLongTimeString(), LOG_TYPE.LOG_DEBUG)

        Try
            ' If GetEntity returns Nothing, reading CustomFieldService throws a
            ' NullReferenceException, which the Catch below turns into False with sErr set.
            Dim manager As Entities.CustomFields.ICustomFieldService = CType(_sdk.GetEntity(Entities.SystemConfiguration.SystemConfigurationGuid), Entities.SystemConfiguration).CustomFieldService

            Dim qPersonQuery As Queries.EntityConfigurationQuery = _sdk.ReportManager.CreateReportQuery(ReportType.EntityConfiguration)
            qPersonQuery.EntityTypeFilter.Add(EntityType.Cardholder, Nothing)
            qPersonQuery.EntityTypeFilter.Add(EntityType.Unit, Nothing)
            qPersonQuery.DownloadAllRelatedData = m_bDownloadRelatedData

            RaiseLoggedEvent("Running Query for All Users:  " & Now.ToLongTimeString(), LOG_TYPE.LOG_DEBUG_DETAIL)

            Dim oQueryResult As Genetec.Sdk.QueryCompletedEventArgs = qPersonQuery.Query()

            RaiseLoggedEvent("Query Done for All Users:  " & Now.ToLongTimeString(), LOG_TYPE.LOG_DEBUG_DETAIL)

            Dim lstUsers As New List(Of System.Guid)
            ' Null Data is only logged and bResult stays True. A timed-out or failed query makes
            ' this return False. Only an exception sets sErr.
            If oQueryResult.Success Then

                If oQueryResult.Data Is Nothing Then
                    RaiseLoggedEvent("Error Looking Up Users. " & "Result.Data is NULL", LOG_TYPE.LOG_ERROR)
                Else
                    For Each oRow As System.Data.DataRow In oQueryResult.Data.Rows
                        ' The first column is converted to a Guid implicitly; a value that cannot
                        ' convert throws and ends the whole method with False.
                        lstUsers.Add(oRow(0))
                    Next

                    bResult = GenetecUpdateUsersFromList(lstUsers, manager, True, Nothing, Nothing, Nothing, Nothing, Nothing, False, Nothing, Nothing)
                End If
            ElseIf oQueryResult.TimedOut Then
                RaiseLoggedEvent("Error Looking Up Users. " & "Result Timed out", LOG_TYPE.LOG_ERROR)
                bResult = False
            Else
                RaiseLoggedEvent("Error Looking Up Users:" & oQueryResult.Error.ToString() & " Severity: " & oQueryResult.ErrorSeverity.ToString(), LOG_TYPE.LOG_ERROR)
                bResult = False
            End If
        Catch ex As Exception
            bResult = False
            sErr = GetExceptionText(ex, 25)
        End Try

        RaiseLoggedEvent("End Update Users:  " & Now.ToLongTimeString(), LOG_TYPE.LOG_DEBUG)

        Return bResult
    End Function

    ''' <summary>
    ''' Returns True only when the activity query succeeded or returned a partial result, and its
    ''' rows were mapped without an exception.
    ''' </summary>
    Public Overrides Function UpdateOccupancy(ByVal sender As Object) As Boolean

        Dim bResult As Boolean = False

        ' Clamps the watermark so a run never looks back more than one day; a last sync three days
        ' ago becomes now minus 24 hours.
        If m_dtLastActivitySync < Date.UtcNow.AddDays(-1) Then
            m_dtLastActivitySync = Date.UtcNow.AddDays(-1)
        End If

        Dim dtSince As Date = m_dtLastActivitySync

        ' Widens the window to at least m_iMinNumHours. With a last sync 10 minutes ago and
        ' m_iMinNumHours = 2, dtSince becomes now minus 2 hours. A value above 24 reaches further
        ' back than the one-day clamp.
        Dim dtSinceMinimum As Date = Date.UtcNow.AddHours(-m_iMinNumHours)
        If dtSince > dtSinceMinimum Then
            dtSince = dtSinceMinimum
        End If

        RaiseLoggedEvent("Pulling activities since: " & dtSince.ToString(), LOG_TYPE.LOG_DEBUG_DETAIL)

        Try

            If CType(_sdk.GetEntity(Entities.SystemConfiguration.SystemConfigurationGuid), Entities.SystemConfiguration) Is Nothing Then
                RaiseLoggedEvent("System configuration returned as null with GUID: " & Entities.SystemConfiguration.SystemConfigurationGuid.ToString(), LOG_TYPE.LOG_ERROR)
                Return False
            End If

            ' Initialize a door activity query.
            Dim doorActivityQuery As Queries.DoorActivityQuery = _sdk.ReportManager.CreateReportQuery(ReportType.DoorActivities)

            ' Set the query's time range.
            doorActivityQuery.SpecifiedStartTime = True
            doorActivityQuery.SpecifiedEndTime = True

            ' Only doors that already have an external id and are not soft-deleted are put into
            ' the activity query.
            Dim sSQL As String = "SELECT external_id " &
                                    "FROM doors " &
                                    "WHERE external_id IS NOT NULL" &
                                    " AND deleted_at IS NULL"
            Dim sErr As String = ""

            ' Iterate through all doors
            Dim dtDoors As System.Data.DataTable = g_dbConn.GetDataTableBySQL(sSQL, Nothing, Nothing, sErr)
            If dtDoors Is Nothing Then
                RaiseLoggedEvent("Error in querying XPE database: " & sErr, LOG_TYPE.LOG_ERROR)
                Return False
            ElseIf dtDoors.Rows.Count <= 0 Then
                RaiseLoggedEvent("No Genetec doors found in XPE db", LOG_TYPE.LOG_DEBUG_DETAIL)
                ' No doors means no query at all, and the watermark is left unchanged.
                Return False
            Else
                For Each dr As System.Data.DataRow In dtDoors.Rows
                    Dim oUID As String = NullToString(dr("external_id"), "")
                    ' RemoveDMPrefix leaves the bare Guid for Guid.Parse. One malformed
                    ' external_id throws FormatException, which is caught below and aborts the
                    ' whole update with False.
                    doorActivityQuery.Doors.Add(System.Guid.Parse(RemoveDMPrefix(oUID)))
                Next dr
            End If

            ' The time is taken before the query runs and later becomes the new watermark, so
            ' activity logged while the query runs falls inside the next window.
            Dim dtQueryStart As Date = Date.UtcNow
            ' Only a start time is passed here; dtSince is also handed to each row mapping below.
            doorActivityQuery.TimeRange.SetTimeRange(dtSince)

            ' Execute the query.
            Dim oQueryResult As Genetec.Sdk.QueryCompletedEventArgs = doorActivityQuery.Query()

            Dim lstActivity As List(Of BaseData) = New List(Of BaseData)

            If oQueryResult IsNot Nothing Then
                ' A PartialResult error is treated like success, so whatever rows came back are
                ' still mapped.
                If oQueryResult.Success OrElse (oQueryResult.Error = ReportError.PartialResult) Then

                    Dim myConn As System.Data.Common.DbConnection = Nothing
                    Dim myTrans As System.Data.Common.DbTransaction = Nothing

                    'Partial Result might really mean there are errors. This is acknowledged by on the Genetec extranet. So we will look at the errors
                    ' back on the Security Desk side in case that's where they are to be found. See Case 166 on the extranet
                    If oQueryResult.Error = ReportError.PartialResult Then
                        RaiseLoggedEvent("Partial result on activity query, run Security Desk query for possible errors", LOG_TYPE.LOG_DEBUG)
                    End If

                    Try
                        ' One connection and transaction are shared by every
                        ' GenetecMapHistoricalActivity call, and the Finally block releases both
                        ' however the loop ends.
                        myConn = g_dbConn.CreateDbConnection("")
                        myConn.Open()
                        myTrans = myConn.BeginTransaction

                        If oQueryResult.Data IsNot Nothing AndAlso oQueryResult.Data.Rows.Count > 0 Then

                            For Each oRow As System.Data.DataRow In oQueryResult.Data.Rows
                                Dim oData As BaseData = GenetecMapHistoricalActivity(oRow,
                                                                    myConn,
                                                                    myTrans,
                                                                    dtSince)
                                If oData IsNot Nothing Then
                                    lstActivity.Add(oData)
                                End If

                            Next
                        End If

                        ' Set even when no rows came back, so an empty but successful query still
                        ' returns True.
                        bResult = True

                    Catch ex As Exception
                        RaiseLoggedEvent("Failed to update Historical Activities: " & GetExceptionText(ex, 25), LOG_TYPE.LOG_ERROR)
                        bResult = False
                    Finally
                        If myTrans IsNot Nothing Then
                            myTrans.Dispose()
                            myTrans = Nothing
                        End If
                        If myConn IsNot Nothing Then
                            If myConn.State <> ConnectionState.Closed Then
                                myConn.Close()
                            End If
                            myConn.Dispose()
                            myConn = Nothing
                        End If
                    End Try

                    If lstActivity.Count > 0 Then
                        ' The type of the first item decides which event receives the whole list,
                        ' so the list is expected to hold a single record type.
                        If TypeOf (lstActivity(0)) Is BadgeActivityData Then
                            RaiseActivitiesAdded(lstActivity)
                        ElseIf TypeOf (lstActivity(0)) Is UserLastZoneData Then
                            RaiseUsersLastZoneUpdated(lstActivity, False)
                        End If

                        ' The watermark advances only when at least one activity mapped; otherwise
                        ' the next run repeats this window, still clamped to one day.
                        If dtQueryStart > m_dtLastActivitySync Then

                            'set new time for next query
                            m_dtLastActivitySync = dtQueryStart
                            ' Reports the new watermark under the last_activity_sync key.
                            RaiseTableStateChangedFromDataManager("last_activity_sync", m_dtLastActivitySync)
                        End If
                    End If
                Else

                    ' This branch leaves bResult False and only logs the error text and severity.
                    Dim sError As String = oQueryResult.Error.ToString()
                    Dim sErrorSeverity As String = oQueryResult.ErrorSeverity.ToString()

                    If oQueryResult.TimedOut Then
                        RaiseLoggedEvent("Request for activities timed out. Current timeout is 3 minutes.", LOG_TYPE.LOG_ERROR)
                    End If
                    If Not String.IsNullOrEmpty(sError) AndAlso sError <> "None" Then
                        RaiseLoggedEvent(
                            "Error in report query with severity (" & sErrorSeverity & "): " & sError,
                            LOG_TYPE.LOG_ERROR)
                    End If

                End If
            Else
                ' Query returned NULL. Nothing we can really do about it
                RaiseLoggedEvent("Result is nothing", LOG_TYPE.LOG_ERROR)
            End If
        Catch exSecurity As SecurityException
            RaiseLoggedEvent("Security exception caught in Genetec SDK: " & GetExceptionText(exSecurity, 25), LOG_TYPE.LOG_ERROR)
        Catch ex As Exception
            RaiseLoggedEvent("Error in activity / occupancy update: " & GetExceptionText(ex, 25), LOG_TYPE.LOG_ERROR)
        End Try

        ' An exception raised after bResult was set True, such as inside RaiseActivitiesAdded, is
        ' logged above and still returns True.
        Return bResult
    End Function

    ''' <summary>
    ''' Compares the cardholder's current access rules with lstOldAccessRules, which holds bare Guid
    ''' strings. Old {A,B} and current {B,C} add C, if group C exists, and remove A. The function
    ''' declares no return type, so its Boolean comes back as Object.
    ''' </summary>
    Private Function GetCardholdersAccessRules(ByRef lstAllGroupsUsers As List(Of BaseData),
                                                    ByRef lstAllGroupsUsersRemoved As List(Of BaseData),
                                                    ByVal c As Entities.Cardholder,
                                                    ByVal lstOldAccessRules As List(Of String),
                                                    ByRef sErr As String,
                                                    ByVal conn As System.Data.Common.DbConnection,
                                                    ByVal trans As System.Data.Common.DbTransaction)

        Dim bResult As Boolean = True

        Try

            For Each g As System.Guid In c.AccessRules

                ' The comparison is on Guid.ToString() text and is case-sensitive, so stored
                ' entries must use that same lowercase hyphenated format to match.
                If Not lstOldAccessRules.Contains(g.ToString()) Then
                    ' Returns -1 when no groups row has this prefixed external_id; such rules are
                    ' skipped without any message.
                    Dim iGroupID As Integer = g_dbConn.GetIDFromField(GetExternalIDPrefix() & g.ToString(), "groups", "external_id", -1, False, conn, trans, False)
                    If iGroupID <> -1 Then
                        Dim mapping_data As New GroupUserData
                        ' The link's external_id is the prefix, the group Guid, an underscore and
                        ' the cardholder Guid, and external_data holds the prefixed cardholder
                        ' Guid.
                        mapping_data.external_id = GetExternalIDPrefix() & g.ToString() & "_" & c.Guid.ToString()
                        mapping_data.group_id = iGroupID
                        mapping_data.external_data = GetExternalIDPrefix() & c.Guid.ToString()
                        lstAllGroupsUsers.Add(mapping_data)
                    End If
                End If

            Next

            For Each g As String In lstOldAccessRules
                ' A stored entry that is not a valid Guid throws, returns False with sErr set, and
                ' leaves any entries already added in lstAllGroupsUsers.
                If Not c.AccessRules.Contains(System.Guid.Parse(g.ToString())) Then
                    Dim mapping_data As New GroupUserData
                    mapping_data.external_id = GetExternalIDPrefix() & g & "_" & c.Guid.ToString()
                    ' Removal records carry only the composite external_id; no group_id is looked
                    ' up for them.
                    lstAllGroupsUsersRemoved.Add(mapping_data)
                End If
            Next

        Catch ex As Exception
            bResult = False
            sErr = "Error in Getting Groups Users: " & GetExceptionText(ex, 25)
        End Try

        Return bResult
    End Function


End Class
