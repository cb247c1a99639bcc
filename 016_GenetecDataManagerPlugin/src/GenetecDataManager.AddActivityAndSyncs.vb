' Sends one access or muster activity out of the local database to the external system, and runs
' the periodic sync entry points of the data manager. AddActivity builds a readable event
' description from database lookups. When m_bRIOEnabled is set, it normalizes the badge data to
' hex, decides whether the read was an entry or an exit, and posts it with PostRIOActivity,
' signing in again and retrying once when needed. When m_SendCustomEvent is set, it then adds
' custom events to a Genetec SDK event transaction and commits them. The update methods check the
' connection with GetStatus, run the matching async sync to completion and log the begin and end
' of each run.
Imports DataManagerBase.modDataManagerEnums
Imports DataManagerBase
Imports Genetec.Sdk
Imports Ralvaria.Models.modXPEModelDataTypes
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports XPressEntry.cXPEDatabaseFuncs
Imports RestSharp
Imports System.Net
Imports System.Data.Common
Imports System.Text.RegularExpressions

Partial Public Class GenetecDataManager
    Inherits cBaseDataManager

    ''' <summary>
    ''' Returns an ACTIVITY_RESULT; sErr carries the reason for any failure. rc starts as an upload
    ''' error and is only set to ACTIVITY_NONE by a successful RIO post or a committed event
    ''' transaction. When both paths run, the event commit result replaces the RIO result.
    ''' </summary>
    Public Overrides Function AddActivity(obj As ActivityData, sender As Object, ByRef sErr As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As ACTIVITY_RESULT
        Dim rc As ACTIVITY_RESULT = ACTIVITY_RESULT.ACTIVITY_UPLOAD_ERROR
        Dim guidUser As Guid = Nothing
        Dim guidCredential As Guid = Nothing
        Dim bEventPosted As Boolean = False
        Dim bIsMusterEvent As Boolean = False

        'Check the RIO Cookie to see if requires refresh
        If m_bRIOEnabled = True Then
            ' An empty m_sRioCookie means no session yet. A failed sign-in returns a connection
            ' error before any description or post is built.
            If m_sRioCookie = "" Then
                Dim sTempCookieID As String = ""
                If Not RIOGetAuth(sTempCookieID, True) Then
                    sErr = "Could Not Authenticate To RIO Server to Send Activity"
                    Return DAILY_ACTIVITY_RESULT.ACTIVITY_CONNECTION_ERROR
                End If
            End If
        End If

        'Get The Cardholder
        Dim sPersonDescription As String
        sPersonDescription = ""
        ' A name already on the activity wins; otherwise the user's first and last names are read
        ' from the users table, and -1 means no user.
        If Not String.IsNullOrEmpty(obj.user_name) Then
            sPersonDescription = "Cardholder: " & obj.user_name
        ElseIf obj.user_id <> -1 Then
            sPersonDescription = "Cardholder: " & g_dbConn.GetFieldFromID(obj.user_id, "users", "first_name", , conn, trans) & " " & g_dbConn.GetFieldFromID(obj.user_id, "users", "last_name", , conn, trans)
        Else
            sPersonDescription = "Cardholder: Unknown"
        End If

        'Get The Credential
        Dim sBadgeDescription As String
        sBadgeDescription = ""
        If Not String.IsNullOrEmpty(obj.badge_no) Then
            sBadgeDescription = "Badge: " & obj.badge_no
        End If

        'Get The Reader Name
        Dim sReaderDescription As String
        sReaderDescription = ""
        ' A reader_id of -1 means no reader, so the reader part of the description stays empty.
        If obj.reader_id <> -1 Then
            sReaderDescription = "Reader: " & g_dbConn.GetFieldFromID(obj.reader_id, "readers", "name", , conn, trans)
        End If

        'Build Door Description
        Dim sDoorDescription As String = ""
        Dim sDoorName As String = ""
        Dim sHandHeldReaderId As String
        Dim nHandHeldReaderId As Integer
        Dim sHandHeldDoorName As String = ""
        ' The handheld reader's external_muster_reader_id links it to a fixed reader.
        ' Integer.TryParse leaves 0 on bad text, so only a positive ID counts as a link.
        sHandHeldReaderId = g_dbConn.GetFieldFromID(obj.reader_id, "readers", "external_muster_reader_id", , conn, trans)
        nHandHeldReaderId = -1
        If sHandHeldReaderId <> Nothing Then
            Integer.TryParse(sHandHeldReaderId, nHandHeldReaderId)
        End If

        ' Muster activity from a linked handheld takes its door name from the linked reader. All
        ' other activity uses door_id, and only positive IDs are looked up.
        If TypeOf obj Is MusterActivityData AndAlso nHandHeldReaderId > 0 Then
            sHandHeldDoorName = g_dbConn.GetFieldFromID(nHandHeldReaderId, "readers", "name", , conn, trans)
            If String.IsNullOrEmpty(sHandHeldDoorName) Then
                sErr = "Door name not found"
                ' ACTIVITY_NO_MAP is recorded here but not returned, so the method goes on, and a
                ' later post or event commit can overwrite it.
                rc = ACTIVITY_RESULT.ACTIVITY_NO_MAP
            Else
                'RIO API expects door name without "Reader: - For" prefix
                sDoorName = getDoorNameFromReader(sHandHeldDoorName)
                sDoorDescription = "Door: " & sDoorName
            End If
        Else
            If obj.door_id > 0 Then
                sDoorName = g_dbConn.GetFieldFromID(obj.door_id, "doors", "name", , conn, trans)
                If String.IsNullOrEmpty(sDoorName) Then
                    sErr = "Door name not found"
                    rc = ACTIVITY_RESULT.ACTIVITY_NO_MAP
                Else
                    sDoorDescription = "Door: " & sDoorName
                End If
            End If
        End If

        'Date must be in this format for the activity to parse in Genetec
        Dim sTimeStamp As String = obj.timestamp.ToString("yyyy-MM-dd HH:mm:ss.ffff")

        Dim sEventDescription As String
        sEventDescription = ""
        ' Joins the non-empty parts with single spaces in person, badge, reader, door order, e.g.
        ' "Cardholder: Unknown Badge: 123 Door: Lobby".
        If sPersonDescription <> "" Then
            sEventDescription = sPersonDescription
        End If
        If sBadgeDescription <> "" Then
            sEventDescription = sEventDescription & IIf(sEventDescription = "", "", " ") & sBadgeDescription
        End If

        If sReaderDescription <> "" Then
            sEventDescription = sEventDescription & IIf(sEventDescription = "", "", " ") & sReaderDescription
        End If

        If sDoorDescription <> "" Then
            sEventDescription = sEventDescription & IIf(sEventDescription = "", "", " ") & sDoorDescription
        End If

        Dim sEnterExit As String = ""
        ' The enter_exit value taken from full_text maps "1" to R1 (entry) and "0" to R2 (exit).
        ' Any other value leaves sEnterExit empty, which skips the RIO post at the check further
        ' down.
        Dim sEntryValue As String = ParseURL(obj.full_text, "enter_exit")

        If sEntryValue = "1" Then
            sEnterExit = "R1"
        ElseIf sEntryValue = "0" Then
            sEnterExit = "R2"
        End If

        Dim sCardholderAttributeValue As String = ""

        Dim bSearched As Boolean = False
        If m_bRIOEnabled Then
            If TypeOf obj Is BadgeActivityData Then
                ' Badge activity takes its raw badge data and the searched flag from full_text. A
                ' missing or unparsable searched value leaves bSearched False.
                sCardholderAttributeValue = ParseURL(obj.full_text, "raw_badge_data")
                Boolean.TryParse(ParseURL(obj.full_text, "searched"), bSearched)
            ElseIf TypeOf obj Is MusterActivityData Then
                sCardholderAttributeValue = NullToString(obj.badge_no)
                ' Muster read at a reader with no door: the doors table is searched for the door
                ' that uses this reader, or its linked fixed reader, as external entry or exit
                ' reader.
                If obj.reader_id > 0 AndAlso obj.door_id = 0 Then
                    bIsMusterEvent = True
                    Dim reader_id As Integer
                    If nHandHeldReaderId > 0 Then
                        reader_id = nHandHeldReaderId
                    Else
                        reader_id = obj.reader_id
                    End If

                    ' The integer reader ID is joined straight into the SQL. Only doors with an
                    ' external_id that are not deleted count, and each row shows whether the match
                    ' was the entry or the exit reader.
                    Dim sql As String = "SELECT name, " &
                                        "case WHEN external_entry_reader_id = " & reader_id & " THEN 1 ELSE 0 END As external_entry_reader, " &
                                        "case WHEN external_exit_reader_id =" & reader_id & " THEN 1 ELSE 0 END As external_exit_reader " &
                                        "FROM doors where (external_entry_reader_id = " & reader_id & " OR external_exit_reader_id = " & reader_id &
                                        ") AND external_id IS NOT NULL AND deleted_at IS NULL"

                    Dim dt As DataTable = g_dbConn.GetDataTableBySQL(sql, conn, trans, sErr)
                    If dt Is Nothing Then
                        ' A Nothing table means the query failed, so a database error is returned
                        ' with sErr from GetDataTableBySQL.
                        Return DAILY_ACTIVITY_RESULT.ACTIVITY_DB_ERROR
                    End If
                    If dt.Rows.Count <= 0 Then
                        sErr &= "Muster Reader is not mapped to a Genetec Reader. Check External Muster Reader for Handheld id:" & obj.reader_id
                        Return ACTIVITY_RESULT.ACTIVITY_NO_MAP
                    Else
                        ' With several matching doors each row overwrites the door name and
                        ' direction, so the last row returned wins.
                        For Each row As DataRow In dt.Rows
                            sDoorName = NullToString(row("name"))
                            If NullToInt(row("external_entry_reader")) = 1 Then
                                sEnterExit = "R1"
                            ElseIf NullToInt(row("external_exit_reader")) = 1 Then
                                sEnterExit = "R2"
                            Else
                                sErr &= "Door is missing. Check External Door for Handheld id:" & obj.reader_id
                            End If
                        Next
                    End If
                End If
            End If
            Try
                ' Both badge data and a direction are needed to post; without them nothing is sent
                ' and rc keeps its current value.
                If sCardholderAttributeValue <> "" AndAlso sEnterExit <> "" Then
                    Dim BadgeValue As Object
                    ' Not in raw mode and the data starts with "0x": the two hex digits after the
                    ' prefix, run through ConvertHexToBinary and b2d, give a bit length, and the
                    ' rest is the card value. The length check keeps Substring(2, 2) in range.
                    If (m_bUseRawData = False) AndAlso sCardholderAttributeValue.ToLower.StartsWith("0x") AndAlso sCardholderAttributeValue.Length >= 4 Then
                        BadgeValue = b2d(ConvertHexToBinary(sCardholderAttributeValue.Substring(2, 2)))
                        sCardholderAttributeValue = sCardholderAttributeValue.Substring(4)
                        ' Bits become hex digits, rounded up to an even count. E.g. 28 bits: 28/4
                        ' = 7 with no remainder, so 7 becomes 8 digits.
                        Dim nHexLength As Int64 = CLng(BadgeValue / 4)
                        If CLng(BadgeValue Mod 4) > 0 Then
                            nHexLength += 1
                        End If
                        If nHexLength Mod 2 = 1 Then
                            nHexLength += 1 'Add a zero
                        End If
                        ' Pads on the left with zeros, then drops leading characters, so the
                        ' rightmost nHexLength digits are kept.
                        Do Until sCardholderAttributeValue.Length >= nHexLength
                            sCardholderAttributeValue = "0" & sCardholderAttributeValue
                        Loop
                        Do Until sCardholderAttributeValue.Length <= nHexLength
                            sCardholderAttributeValue = sCardholderAttributeValue.Substring(1)
                        Loop
                    ElseIf (m_bUseRawData = True) OrElse (bSearched) OrElse bIsMusterEvent Then 'Raw Data with no 0x0x on the front
                        If TypeOf obj Is MusterActivityData Then
                            sCardholderAttributeValue = g_dbConn.GetFieldFromField(obj.badge_no, "badges", "raw_badge_data", , conn, trans, "badge_no")
                        Else
                            Dim sTempRawData As String
                            sTempRawData = g_dbConn.GetFieldFromID(obj.badge_id, "badges", "raw_badge_data", , conn, trans)
                            If sTempRawData <> "" Then
                                sCardholderAttributeValue = sTempRawData
                            End If
                        End If
                        ' A "0x" prefix again gives the bit length. Without it, each character
                        ' counts as 4 bits, e.g. "1A2B" gives 16.
                        If sCardholderAttributeValue.ToLower.StartsWith("0x") Then
                            BadgeValue = b2d(ConvertHexToBinary(sCardholderAttributeValue.Substring(2, 2)))
                            sCardholderAttributeValue = sCardholderAttributeValue.Substring(4)
                        Else
                            Dim nLength As Integer = 0
                            For Each obyte As Char In sCardholderAttributeValue
                                nLength += 4
                            Next
                            BadgeValue = nLength
                        End If

                        ' Ceiling and rounding up to even. E.g. 26 bits: 6.5 becomes 7, then 8
                        ' digits, so "3FFFFFF" is padded to "03FFFFFF".
                        Dim iHexLength As Int64 = CLng(Math.Ceiling(BadgeValue / 4))
                        If iHexLength Mod 2 > 0 Then
                            iHexLength += 1 'Add a zero
                        End If
                        Do Until sCardholderAttributeValue.Length >= iHexLength
                            sCardholderAttributeValue = "0" & sCardholderAttributeValue
                        Loop
                        Do Until sCardholderAttributeValue.Length <= iHexLength
                            sCardholderAttributeValue = sCardholderAttributeValue.Substring(1)
                        Loop
                    Else
                        ' Any other data is sent unchanged, with a bit length of 4 per character.
                        Dim nLength As Integer = 0
                        For Each obyte As Char In sCardholderAttributeValue
                            nLength += 4
                        Next
                        BadgeValue = nLength
                    End If
                    Try
                        ' The post only accepts plain hex digits, so anything else, including a
                        ' value left with a prefix, is reported as unmapped instead of sent.
                        If Not Regex.Match(sCardholderAttributeValue, "^([0-9a-fA-F]+)$").Success Then
                            sErr = "Badge data is not in Hex format. Cannot post to RIO. Badge Data:" & sCardholderAttributeValue
                            Return ACTIVITY_RESULT.ACTIVITY_NO_MAP
                        End If
                        ' Sends the door name, R1/R2, the formatted timestamp, the bit length, the
                        ' hex value and whether entry was granted. sErr is passed through for the
                        ' call to fill.
                        Dim RestResponse As IRestResponse = PostRIOActivity(sDoorName, sEnterExit, sTimeStamp, BadgeValue, sCardholderAttributeValue, obj.entry_granted, sErr)
                        If RestResponse.ResponseStatus = ResponseStatus.Completed Then
                            If RestResponse.StatusCode = HttpStatusCode.OK Then
                                'Connected and Logged In
                                m_sRioCookie = RestResponse.Cookies.Item(0).Value
                                If RestResponse.Content <> "OK" Then 'Content="OK" means badge was created successfully
                                    If Not String.IsNullOrEmpty(RestResponse.Content) Then
                                        sErr = RestResponse.Content
                                    Else
                                        sErr = "RIO Empty Response"
                                    End If
                                    Return ACTIVITY_RESULT.ACTIVITY_DB_ERROR
                                End If
                                rc = ACTIVITY_RESULT.ACTIVITY_NONE
                            ElseIf RestResponse.StatusCode = HttpStatusCode.Found Then
                                'Not Logged In Authenticate First
                                Dim rioToken As String = ""
                                ' Signs in again and retries the post exactly once. A second
                                ' redirect falls into the else branch below and is reported as a
                                ' server error.
                                If Not RIOGetAuth(rioToken, True) Then
                                    sErr = "Could Not Authenticate To RIO Server to Send Activity"
                                    Return DAILY_ACTIVITY_RESULT.ACTIVITY_CONNECTION_ERROR
                                End If
                                RestResponse = PostRIOActivity(sDoorName, sEnterExit, sTimeStamp, BadgeValue, sCardholderAttributeValue, obj.entry_granted, sErr)
                                If RestResponse.ResponseStatus = ResponseStatus.Completed Then
                                    If RestResponse.StatusCode = HttpStatusCode.OK Then
                                        m_sRioCookie = RestResponse.Cookies.Item(0).Value
                                        If RestResponse.Content <> "OK" Then 'Content="OK" means badge was created successfully
                                            If Not String.IsNullOrEmpty(RestResponse.Content) Then
                                                sErr = RestResponse.Content
                                            Else
                                                sErr = "RIO Empty Response"
                                            End If
                                            Return ACTIVITY_RESULT.ACTIVITY_DB_ERROR
                                        End If
                                        rc = ACTIVITY_RESULT.ACTIVITY_NONE
                                    Else
                                        sErr = "RIO Server Error: " & RestResponse.Content
                                        rc = ACTIVITY_RESULT.ACTIVITY_DB_ERROR
                                    End If
                                Else
                                    'Unable To Connect To Server HTTP ERROR
                                    sErr = "Couldn't Connect to RIO Server: " & RestResponse.ErrorMessage.ToString()
                                    rc = ACTIVITY_RESULT.ACTIVITY_CONNECTION_ERROR
                                End If
                            ElseIf RestResponse.StatusCode = HttpStatusCode.ServiceUnavailable Then
                                sErr = "RIO service unavailable."
                                rc = ACTIVITY_RESULT.ACTIVITY_CONNECTION_ERROR
                            Else
                                If RestResponse.Content = "OK" Then 'Content="OK" means badge not found
                                    sErr = "Badge Does Not exist in Genetec System"
                                    Return ACTIVITY_RESULT.ACTIVITY_NO_MAP
                                Else
                                    If Not String.IsNullOrEmpty(RestResponse.Content) Then
                                        sErr = RestResponse.Content
                                    Else
                                        sErr = "RIO Empty Response"
                                    End If
                                    Return ACTIVITY_RESULT.ACTIVITY_DB_ERROR
                                End If
                            End If
                        Else
                            ' The request never completed, e.g. on a timeout or a refused
                            ' connection, so the error text comes from RestSharp instead of the
                            ' server.
                            sErr = "Couldn't Connect to RIO Server: " & RestResponse.ErrorMessage.ToString()
                            rc = ACTIVITY_RESULT.ACTIVITY_CONNECTION_ERROR
                        End If
                    Catch ex As TimeoutException
                        ' Timeouts are reported as connection errors; any other exception counts
                        ' as an upload error.
                        rc = ACTIVITY_RESULT.ACTIVITY_CONNECTION_ERROR
                        sErr = GetExceptionText(ex)
                    Catch ex As Exception
                        rc = ACTIVITY_RESULT.ACTIVITY_UPLOAD_ERROR
                        sErr = GetExceptionText(ex)
                    End Try
                End If
            Catch ex As Exception
                ' Catches failures from the badge reformatting, such as Substring on data too
                ' short after a reloaded "0x" prefix.
                rc = ACTIVITY_RESULT.ACTIVITY_UPLOAD_ERROR
                sErr = GetExceptionText(ex)
            End Try
        End If

        If m_SendCustomEvent Then
            Try
                ' All events for this activity go into one transaction, so they are committed
                ' together.
                Dim myEventTransaction As Genetec.Sdk.Workflows.EventTransaction = _sdk.TransactionManager.CreateEventTransaction()
                ' One GroupId links the cardholder and credential events of this activity; the
                ' area event does not get it.
                Dim sGroupId As Guid = Guid.NewGuid

                'Specific Area Event Goes Here 
                If m_iAreaEventID <> -1 Then
                    ' The end zone's external_id, after RemoveDMPrefix, must parse as a Guid.
                    ' Malformed text makes New Guid throw, which the outer Catch turns into an
                    ' upload error.
                    Dim zoneExternalId As String = RemoveDMPrefix(g_dbConn.GetFieldFromID(obj.zone_end_id, "zones", "external_id", ""))
                    Dim guidArea As Guid = Nothing
                    If Not String.IsNullOrEmpty(zoneExternalId) Then
                        guidArea = New Guid(zoneExternalId)
                        Dim ev2 As Genetec.Sdk.Events.CustomEventInstance = _sdk.ActionManager.BuildEvent(EventType.CustomEvent, guidArea)
                        ev2.Id = New Entities.CustomEvents.CustomEventId(m_iAreaEventID)
                        ev2.Message = sEventDescription
                        ev2.Timestamp = obj.timestamp
                        _sdk.TransactionManager.AddEventToTransaction(myEventTransaction, ev2)
                        bEventPosted = True
                    End If

                End If

                ' Runs when either the granted or the denied cardholder event ID is set;
                ' entry_granted picks which ID goes on the event.
                If m_iCardholderEventID <> -1 OrElse m_iCardholderEventDeniedID <> -1 Then
                    Dim cardholderExternalId As String = RemoveDMPrefix(g_dbConn.GetFieldFromID(obj.user_id, "users", "external_id", ""))
                    If Not String.IsNullOrEmpty(cardholderExternalId) Then
                        guidUser = New Guid(cardholderExternalId)
                        Dim ev4 = _sdk.ActionManager.BuildEvent(EventType.PersonUsedCredential, guidUser)
                        Dim ev3 As Genetec.Sdk.Events.CustomEventInstance = _sdk.ActionManager.BuildEvent(EventType.CustomEvent, guidUser)
                        If obj.entry_granted Then
                            If m_iCardholderEventID <> -1 Then
                                ev3.Id = New Entities.CustomEvents.CustomEventId(m_iCardholderEventID)
                            End If
                        Else
                            If m_iCardholderEventDeniedID <> -1 Then
                                ev3.Id = New Entities.CustomEvents.CustomEventId(m_iCardholderEventDeniedID)
                            End If
                        End If
                        ' The user's Guid from users.external_id is the source entity, so the
                        ' event shows on that cardholder.
                        ev3.SourceEntity = guidUser
                        ev3.GroupId = sGroupId
                        ev3.Message = sEventDescription
                        ev3.Timestamp = obj.timestamp
                        _sdk.TransactionManager.AddEventToTransaction(myEventTransaction, ev3)
                        bEventPosted = True
                    End If

                End If

                ' Same as the cardholder event, but keyed by the badge's external_id.
                ' OfflinePeriod.Never is set only on this event.
                If m_iCredentialEventID <> -1 OrElse m_iCredentialEventDeniedID <> -1 Then
                    Dim credentialExternalId As String = RemoveDMPrefix(g_dbConn.GetFieldFromID(obj.badge_id, "badges", "external_id", ""))
                    If Not String.IsNullOrEmpty(credentialExternalId) Then
                        guidCredential = New Guid(credentialExternalId)
                        Dim ev5 As Genetec.Sdk.Events.CustomEventInstance = _sdk.ActionManager.BuildEvent(EventType.CustomEvent, guidCredential)
                        If obj.entry_granted Then
                            If m_iCredentialEventID <> -1 Then
                                ev5.Id = New Entities.CustomEvents.CustomEventId(m_iCredentialEventID)
                            End If
                        Else
                            If m_iCredentialEventDeniedID <> -1 Then
                                ev5.Id = New Entities.CustomEvents.CustomEventId(m_iCredentialEventDeniedID)
                            End If
                        End If
                        Dim types As List(Of EntityType) = ev5.SourceEntityTypes
                        ev5.SourceEntity = guidCredential
                        ev5.GroupId = sGroupId
                        ev5.Message = sEventDescription
                        ev5.Timestamp = obj.timestamp
                        ev5.OfflinePeriod = OfflinePeriodType.Never
                        _sdk.TransactionManager.AddEventToTransaction(myEventTransaction, ev5)
                        bEventPosted = True
                    End If

                End If

                ' Commits only if at least one event was added; otherwise sErr explains why, and
                ' rc keeps the result of the RIO step or its starting value.
                If bEventPosted Then
                    Try
                        If _sdk.TransactionManager.CommitEventTransaction(myEventTransaction) Then
                            rc = ACTIVITY_RESULT.ACTIVITY_NONE
                        Else
                            sErr = "Event transaction commit failed"
                            rc = ACTIVITY_RESULT.ACTIVITY_UPLOAD_ERROR
                        End If
                    Catch ex As SdkException
                        ' SDK exceptions during commit are treated as connection errors, unlike
                        ' the general upload error below.
                        rc = ACTIVITY_RESULT.ACTIVITY_CONNECTION_ERROR
                        sErr = GetExceptionText(ex)
                    End Try
                Else
                    sErr = "Event details not set so unable to commit transaction"
                End If

            Catch ex As Exception
                rc = ACTIVITY_RESULT.ACTIVITY_UPLOAD_ERROR
                sErr = GetExceptionText(ex)
            End Try
        End If 'm_SendCustomEvent

        Return rc

    End Function

    ''' <summary>
    ''' Returns False at once when GetStatus fails. Occupancy is synced only when activities come
    ''' from the data manager or cardholder occupancy updates are on; otherwise the run counts as a
    ''' success.
    ''' </summary>
    Public Overrides Function UpdateActivities(sender As Object) As Boolean
        RaiseLoggedEvent("Activity Update Begin:  " & Now.ToLongTimeString, LOG_TYPE.LOG_INFO)
        Dim sTemp As String = ""

        If Not GetStatus(sTemp) Then
            RaiseLoggedEvent("Error connecting in UpdateActivities: " & sTemp, LOG_TYPE.LOG_ERROR)
            Return False
        End If

        'Update Activities
        Dim rc As Boolean = True
        If m_bActivitiesFromDM Or m_bUpdateCardholderOccupancy Then
            rc = UpdateOccupancy(sender)
        End If
        If rc Then
            RaiseLoggedEvent("Activity Update Finish Success:  " & Now.ToLongTimeString, LOG_TYPE.LOG_INFO)
        Else
            RaiseLoggedEvent("Activity Update Finish Failure:  " & Now.ToLongTimeString & ":" & sTemp, LOG_TYPE.LOG_INFO)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Runs the partial sync to completion on the calling thread; GetAwaiter().GetResult rethrows a
    ''' failed task's exception directly instead of wrapping it. sTemp in the failure log only holds
    ''' text from GetStatus.
    ''' </summary>
    Public Overrides Function UpdatePartialTables(ByVal sender As Object) As Boolean
        Dim rc As Boolean
        Dim sTemp As String = ""
        RaiseLoggedEvent("Partial Table Update Begin:  " & Now.ToLongTimeString, LOG_TYPE.LOG_INFO)

        If Not GetStatus(sTemp) Then
            RaiseLoggedEvent("Error connecting in UpdatePartialTables: " & sTemp, LOG_TYPE.LOG_ERROR)
            Return False
        End If

        'Update Partial
        rc = RunPartialUpdateAsync(False).GetAwaiter().GetResult
        If rc Then
            RaiseLoggedEvent("Partial Table Update Finish Success: " & Now.ToLongTimeString, LOG_TYPE.LOG_INFO)
        Else
            RaiseLoggedEvent("Partial Table Update Finish Failure: " & Now.ToLongTimeString & vbNewLine & sTemp, LOG_TYPE.LOG_INFO)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Full sync, then a purge of processed rows in software_event_queue, whichever way the sync
    ''' ended.
    ''' </summary>
    Public Overrides Function UpdateTables(ByVal sender As Object) As Boolean
        Dim rc As Boolean
        Dim sTemp As String = ""
        RaiseLoggedEvent("Full Table Update Begin:  " & Now.ToLongTimeString, LOG_TYPE.LOG_INFO)

        If Not GetStatus(sTemp) Then
            RaiseLoggedEvent("Error connecting in UpdateTables: " & sTemp, LOG_TYPE.LOG_ERROR)
            Return False
        End If

        'Update tables
        rc = UpdateTablesAsync().GetAwaiter().GetResult

        'clean up old software events
        If m_bCardholderEvents OrElse m_bCredentialEvents OrElse m_bAccessRuleEvents OrElse m_bUpdateCardholderOccupancy OrElse m_bActivitiesFromDM Then

            ' The cutoff is now minus m_iDaysBetweenSoftwareEventCleanup days, e.g. 7 gives a week
            ' ago, as a literal timestamp string. Counting first skips the delete when nothing is
            ' old enough.
            Dim nNum As Integer = g_dbConn.ExecuteScalarQuery("SELECT COUNT(id) FROM software_event_queue WHERE processed <> 0 AND created_at < '" & Format(DateTime.Now.AddDays(-m_iDaysBetweenSoftwareEventCleanup), "yyyy-MM-dd HH:mm:ss.FFFFFFF") & "'", , , , "")
            If nNum > 0 Then
                Dim sSql As String = "DELETE FROM software_event_queue WHERE processed <> 0 AND updated_at < '" & Format(DateTime.Now.AddDays(-m_iDaysBetweenSoftwareEventCleanup), "yyyy-MM-dd HH:mm:ss.FFFFFFF") & "'"
                Dim nResult As Integer = g_dbConn.ExecuteNonQuery(sSql, sTemp)
                ' ExecuteNonQuery's result is taken as a deleted-row count when it is 0 or more,
                ' and as a failure when it is -1, with the error text in sTemp.
                If nResult > -1 Then
                    RaiseLoggedEvent("Removed " & nResult & " old software Events", LOG_TYPE.LOG_DB)
                Else
                    RaiseLoggedEvent("Failed to remove old software events. There are " & nNum & " events that are passed the due date to remove.  Error: " & sTemp, LOG_TYPE.LOG_ERROR)
                End If
            End If
        End If

        If rc Then
            RaiseLoggedEvent("Full Table Update Finish Success:  " & Now.ToLongTimeString, LOG_TYPE.LOG_INFO)
        Else
            RaiseLoggedEvent("Full Table Update Finish Failure: " & Now.ToLongTimeString & vbNewLine & sTemp, LOG_TYPE.LOG_INFO)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Runs UpdateSingleTableAsync for the given list and partial flag, and blocks until it
    ''' finishes. sErr and oPreviousSyncData are not set here.
    ''' </summary>
    Public Overrides Function UpdateSingleTable(sender As Object,
                                                listName As LISTS,
                                                bPartial As Boolean,
                                                ByRef sErr As String,
                                                Optional ByRef oPreviousSyncData As Object = Nothing) As Boolean
        Return UpdateSingleTableAsync(listName, bPartial).GetAwaiter.GetResult
    End Function

End Class
