' Converts SDK entities (access rules, schedules, areas, access points, doors and cardholders)
' into local model records, each keyed by an external ID made of GetExternalIDPrefix() plus the
' entity Guid. Group-user links and doors are built by looking up rows already stored through
' g_dbConn, inside the caller's connection and transaction. A group or user that has not been
' saved yet yields no link, and a reader that has not been saved yet yields -1, so those records
' need to be stored before the mappers that depend on them run. Timezone intervals are appended to
' a list the caller passes in rather than returned. Access denied by the SDK is logged at debug
' level and the entity is skipped; other failures are either rethrown or logged as critical,
' depending on the mapper.
Imports DataManagerBase
Imports Ralvaria.Utilities.Logging
Imports Genetec.Sdk
Imports Genetec.Sdk.Entities
Imports Genetec.Sdk.Queries
Imports Genetec.Sdk.Credentials
Imports Genetec.Sdk.Entities.AccessControl
Imports Genetec.Sdk.Entities.Coverages
Imports Ralvaria.Utilities
Imports System.ComponentModel
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports System.Data.Common
Imports System.Collections.ObjectModel
Imports Ralvaria.Dialogs.FilePicker
Partial Public Class GenetecDataManager
    Inherits DataManagerBase.cBaseDataManager


    ''' <summary>
    ''' Builds one link for each visitor or cardholder member of an access rule whose user row
    ''' already exists. Cardholder-group members are expanded by AddAllUsersFromCardholderGroup into
    ''' the same list. A null rule, or a rule whose group row is not found, returns an empty list
    ''' rather than Nothing.
    ''' </summary>
    Private Function GenetecMapGroupUser(geneAccessRule As AccessRule, ByVal conn As DbConnection, ByVal trans As DbTransaction) As List(Of Ralvaria.Models.BaseData)
        Dim cGroups As New List(Of Ralvaria.Models.BaseData)
        If Not geneAccessRule Is Nothing Then
            'Find Ralvaria Group
            Dim groupID As Integer = g_dbConn.GetIDFromField(GetExternalIDPrefix() & geneAccessRule.Guid.ToString(), "groups", "external_id", -1, conn:=conn, trans:=trans)
            ' The -1 passed as the default to GetIDFromField is the not-found marker tested here
            ' and at the user lookup below.
            If groupID <> -1 Then
                'Loop through each Member in the Access Rule
                For Each gMember In geneAccessRule.Members
                    'Get the type of entity
                    Dim entType As EntityType
                    ' If the type lookup throws, the exception message decides the outcome: the
                    ' member is either logged at debug level and skipped, or the exception is
                    ' rethrown and the whole mapping is abandoned.
                    Try
                        entType = _sdk.GetEntityType(gMember)
                    Catch ex As Exception
                        If ex.Message = "" Then
                            RaiseLoggedEvent("Found Group User that Genetec User does not have access to. Skipping Guid- " & gMember.ToString(), LOG_TYPE.INFO_DEBUG)
                            Continue For
                        Else
                            Throw ex
                        End If
                    End Try
                    'If the type is a User or a Cardholder
                    If (entType = EntityType.Visitor Or entType = EntityType.Cardholder) Then
                        Dim userID As Integer = g_dbConn.GetIDFromField(GetExternalIDPrefix() & gMember.ToString(), "users", "external_id", -1, conn:=conn, trans:=trans)
                        If userID <> -1 Then
                            Dim ug As New GroupUserData()
                            ' The key joins the prefix, rule Guid, an underscore and member Guid.
                            ' With prefix P, rule R and member M it is "PR_M", so one user in two
                            ' rules gives two distinct links, and remapping the same pair gives
                            ' the same key.
                            ug.external_id = GetExternalIDPrefix() & geneAccessRule.Guid.ToString() & "_" & gMember.ToString()
                            ug.external_data = GetExternalIDPrefix() & gMember.ToString()
                            ug.group_id = groupID
                            ug.user_id = userID
                            cGroups.Add(ug)
                        End If
                    End If

                    ' A cardholder-group member is not linked itself; only the users inside it are
                    ' added.
                    If entType = EntityType.CardholderGroup Then
                        AddAllUsersFromCardholderGroup(gMember, geneAccessRule, groupID, conn, trans, cGroups)
                    End If
                Next
            End If
        End If
        Return cGroups
    End Function

    ''' <summary>
    ''' A null rule gives Nothing. The rule's Description goes into external_data, since the group
    ''' record is given no separate description here.
    ''' </summary>
    Private Function GenetecMapGroup(c As AccessRule) As Ralvaria.Models.GroupData
        Dim cGroup As GroupData = Nothing
        If Not c Is Nothing Then
            cGroup = New GroupData()
            cGroup.external_id = GetExternalIDPrefix() & c.Guid.ToString()
            cGroup.name = c.Name
            cGroup.external_data = c.Description
        End If
        Return cGroup
    End Function

    ''' <summary>
    ''' Returns Nothing for a null schedule, or when reading its fields throws; that failure is
    ''' logged as critical and does not propagate.
    ''' </summary>
    Private Function GenetecMapTimezone(c As Schedule, sErr As String) As Ralvaria.Models.TimezoneData
        Dim cTZ As TimezoneData = Nothing
        If Not c Is Nothing Then
            Try
                Dim cTimezone As New Ralvaria.Models.TimezoneData
                cTimezone.external_id = GetExternalIDPrefix() & c.Guid.ToString()
                cTimezone.name = c.Name
                cTimezone.description = c.Description
                cTZ = cTimezone
            Catch ex As Exception
                RaiseLoggedEvent("Error mapping timezone " & c.Name & " - " & ex.Message, LOG_TYPE.ERR_CRIT)
            End Try
        End If
        Return cTZ
    End Function

    ''' <summary>
    ''' Only DailyCoverage and WeeklyCoverage schedules produce intervals; any other coverage type
    ''' adds nothing. Exceptions are logged and swallowed, so in the weekly branch the list may
    ''' already hold the intervals added before the failure.
    ''' </summary>
    Private Sub GenetecMapTimezoneInterval(c As Schedule, tzID As Integer, ByRef lstTimezoneIntervals As List(Of Ralvaria.Models.BaseData))
        Dim cTimezoneInterval As Ralvaria.Models.TimezoneIntervalData = Nothing
        If Not c Is Nothing Then
            Try
                If TypeOf c.Coverage Is DailyCoverage Then
                    Dim d As DailyCoverage = CType(c.Coverage, DailyCoverage)
                    ' Only the first coverage item of a daily schedule becomes an interval; any
                    ' later items are ignored.
                    If d.CoverageItems.Count > 0 Then
                        Dim y As CoverageItem = d.CoverageItems.Item(0)
                        ' The Integer hour and minute are held as strings so they can be compared
                        ' with "24" and concatenated into the key. VB converts them back to
                        ' Integer when they are passed to the DateTime constructor.
                        Dim StartHour As String = y.SdkStartTime.Hour
                        Dim StartMinute As String = y.SdkStartTime.Minute
                        Dim StartSecond As String = "0"
                        Dim EndHour As String = y.SdkEndTime.Hour
                        Dim EndMinute As String = y.SdkEndTime.Minute
                        Dim EndSecond As String = "0"
                        ' DateTime accepts hours 0 to 23 only, so hour 24 is clamped to the last
                        ' second of the day. For example, 8:00 to 24:00 becomes 08:00:00 to
                        ' 23:59:59.
                        If StartHour = "24" Then StartHour = "23" : StartMinute = "59" : StartSecond = "59"
                        If EndHour = "24" Then EndHour = "23" : EndMinute = "59" : EndSecond = "59"

                        Dim cti As TimezoneIntervalData = New TimezoneIntervalData()
                        cti.timezone_id = tzID
                        ' The times in the key are unpadded: 8:05 to 17:00 gives
                        ' "...Guid_8:5_17:0".
                        cti.external_id = GetExternalIDPrefix() & c.Guid.ToString() & "_" & StartHour & ":" & StartMinute & "_" & EndHour & ":" & EndMinute
                        ' Only the time of day carries meaning; the date part is the date on which
                        ' the mapping runs.
                        cti.start_time = New DateTime(Now.Year, Now.Month, Now.Day, StartHour, StartMinute, StartSecond)
                        cti.end_time = New DateTime(Now.Year, Now.Month, Now.Day, EndHour, EndMinute, EndSecond)
                        ' A daily schedule applies to all seven days.
                        cti.sunday = True
                        cti.monday = True
                        cti.tuesday = True
                        cti.wednesday = True
                        cti.thursday = True
                        cti.friday = True
                        cti.saturday = True
                        cTimezoneInterval = cti

                        If Not cTimezoneInterval Is Nothing Then
                            lstTimezoneIntervals.Add(cTimezoneInterval)
                        End If
                    End If
                ElseIf TypeOf c.Coverage Is WeeklyCoverage Then
                    ' dows and coverageItems are filled in step, with Sunday as 0 through Saturday
                    ' as 6, so the n-th item belongs to the n-th day. The loop below keeps that
                    ' pairing by taking dows from the front.
                    Dim dows As New List(Of Integer)
                    Dim times As New Dictionary(Of String, List(Of Integer))
                    Dim weekly As WeeklyCoverage = CType(c.Coverage, WeeklyCoverage)
                    Dim coverageItems As New List(Of CoverageItem)
                    ' Each day contributes only its first coverage item.
                    If weekly.SundayCoverage.CoverageItems.Count > 0 Then
                        coverageItems.Add(weekly.SundayCoverage.CoverageItems.First())
                        dows.Add(0)
                    End If
                    If weekly.MondayCoverage.CoverageItems.Count > 0 Then
                        coverageItems.Add(weekly.MondayCoverage.CoverageItems.First())
                        dows.Add(1)
                    End If
                    If weekly.TuesdayCoverage.CoverageItems.Count > 0 Then
                        coverageItems.Add(weekly.TuesdayCoverage.CoverageItems.First())
                        dows.Add(2)
                    End If
                    If weekly.WednesdayCoverage.CoverageItems.Count > 0 Then
                        coverageItems.Add(weekly.WednesdayCoverage.CoverageItems.First())
                        dows.Add(3)
                    End If
                    If weekly.ThursdayCoverage.CoverageItems.Count > 0 Then
                        coverageItems.Add(weekly.ThursdayCoverage.CoverageItems.First())
                        dows.Add(4)
                    End If
                    If weekly.FridayCoverage.CoverageItems.Count > 0 Then
                        coverageItems.Add(weekly.FridayCoverage.CoverageItems.First())
                        dows.Add(5)
                    End If
                    If weekly.SaturdayCoverage.CoverageItems.Count > 0 Then
                        coverageItems.Add(weekly.SaturdayCoverage.CoverageItems.First())
                        dows.Add(6)
                    End If
                    For Each coverageItem In coverageItems
                        Dim StartHour As String = coverageItem.SdkStartTime.Hour
                        Dim StartMinute As String = coverageItem.SdkStartTime.Minute
                        Dim EndHour As String = coverageItem.SdkEndTime.Hour
                        Dim EndMinute As String = coverageItem.SdkEndTime.Minute
                        ' Seconds are not kept in the key; they are restored from the 23:59 check
                        ' when the key is split again.
                        If StartHour = "24" Then StartHour = "23" : StartMinute = "59"
                        If EndHour = "24" Then EndHour = "23" : EndMinute = "59"

                        ' Days that share identical start and end times collapse into one key. For
                        ' example, Mon-Fri 8:00-17:00 plus Sat 9:00-12:00 give "8:0:17:0" with
                        ' days 1-5 and "9:0:12:0" with day 6, so two intervals result.
                        Dim key As String = StartHour & ":" & StartMinute & ":" & EndHour & ":" & EndMinute
                        If Not times.ContainsKey(key) Then
                            times.Add(key, New List(Of Integer))
                        End If
                        ' Takes this item's day from the front of dows and then removes it,
                        ' keeping the pairing with the next item.
                        times.Item(key).Add(dows.First())
                        dows.RemoveAt(0)
                    Next
                    For Each k In times.Keys
                        Dim cti As TimezoneIntervalData = New TimezoneIntervalData()
                        cti.timezone_id = tzID
                        ' This key uses the numeric tzID, not the schedule Guid, followed by the
                        ' time key. With tzID 12 it is the prefix followed by "12_8:0:17:0".
                        cti.external_id = GetExternalIDPrefix() & tzID & "_" & k
                        ' The key splits back into four parts: start hour, start minute, end hour
                        ' and end minute.
                        Dim parts As String() = k.Split(CChar(":"))
                        Dim start_sec As String = "0"
                        Dim end_sec As String = "0"
                        ' Because seconds were dropped from the key, any 23:59 end gets 59
                        ' seconds, so a clamped 24:00 ends at 23:59:59, matching the daily branch.
                        ' A real 23:59 also gains the 59 seconds.
                        If (parts(0) & ":" & parts(1) = "23:59") Then start_sec = "59"
                        If (parts(2) & ":" & parts(3) = "23:59") Then end_sec = "59"

                        cti.start_time = New DateTime(Now.Year, Now.Month, Now.Day, parts(0), parts(1), start_sec)
                        cti.end_time = New DateTime(Now.Year, Now.Month, Now.Day, parts(2), parts(3), end_sec)
                        ' Only the days grouped under this key are set to True; the other day
                        ' flags are left as constructed.
                        For Each dow In times.Item(k)
                            Select Case dow
                                Case 0 : cti.sunday = True
                                Case 1 : cti.monday = True
                                Case 2 : cti.tuesday = True
                                Case 3 : cti.wednesday = True
                                Case 4 : cti.thursday = True
                                Case 5 : cti.friday = True
                                Case 6 : cti.saturday = True
                            End Select
                        Next

                        cTimezoneInterval = cti

                        If Not cTimezoneInterval Is Nothing Then
                            lstTimezoneIntervals.Add(cTimezoneInterval)
                        End If

                    Next

                End If
            Catch ex As Exception
                ' Errors are logged as critical and not rethrown, so the caller carries on with
                ' whatever intervals were added before the failure.
                RaiseLoggedEvent("Error mapping timezone interval" & c.Name & "-" & ex.Message, LOG_TYPE.ERR_CRIT)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' A null area gives Nothing. A null Description becomes a string through NullToString.
    ''' </summary>
    Private Function GenetecMapZone(c As Area) As Ralvaria.Models.ZoneData
        Dim cZone As ZoneData = Nothing
        If Not c Is Nothing Then
            cZone = New ZoneData()
            cZone.external_id = GetExternalIDPrefix() & c.Guid.ToString()
            cZone.name = c.Name
            cZone.description = Ralvaria.Utilities.NullToString(c.Description)
            Dim pplCount As Integer = c.GetPeopleCount()
        End If
        Return cZone
    End Function

    ''' <summary>
    ''' Only access points of type Door become readers; other types and a null input return Nothing.
    ''' </summary>
    Private Function GenetecMapReader(c As AccessPoint) As Ralvaria.Models.ReaderData
        If Not c Is Nothing Then
            If c.AccessPointType = AccessPointType.Door Then
                Try
                    ' Resolves the access point's door so the reader can be named "Door :
                    ' AccessPoint". If the door comes back Nothing, the access point name is used
                    ' alone. A privileges error is logged at debug level and returns Nothing; any
                    ' other exception is rethrown.
                    Dim d As Door = CType(_sdk.GetEntity(c.Door), Door)
                    Dim cReader As Ralvaria.Models.ReaderData = New ReaderData()
                    ' GenetecMapDoor looks readers up by prefix plus door-side Guid, so a side
                    ' finds this reader only when that Guid equals the access point Guid used
                    ' here.
                    cReader.external_id = GetExternalIDPrefix() & c.Guid.ToString()
                    If Not d Is Nothing Then
                        cReader.name = d.Name & " : " & c.Name
                    Else
                        cReader.name = c.Name
                    End If

                    Return cReader
                Catch ex As Exception
                    If ex.Message.Contains("sufficient privileges") Then
                        RaiseLoggedEvent("Found Access Point that Genetec User does not have access to. Skipping Guid- " & c.Door.ToString(), LOG_TYPE.INFO_DEBUG)
                        Return Nothing
                    Else
                        Throw ex
                    End If
                End Try

            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' West or Front sides become the entry reader and East or Back sides the exit reader; a reader
    ''' not yet stored gives -1. Zone IDs are filled only when the door has at least one side.
    ''' </summary>
    Private Function GenetecMapDoor(d As Door, ByVal conn As DbConnection, ByVal trans As DbTransaction) As Ralvaria.Models.DoorData
        Dim doorData As DoorData = Nothing
        If Not d Is Nothing Then
            doorData = New DoorData()
            doorData.external_id = GetExternalIDPrefix() & d.Guid.ToString()
            doorData.name = d.Name
            If d.DoorSides.Count > 0 Then
                For Each sideGUID In d.DoorSides
                    'get the door side entity
                    Dim ds As DoorSide
                    Try
                        ds = CType(_sdk.GetEntity(sideGUID), DoorSide)
                    Catch ex As Exception
                        If ex.Message.Contains("sufficient privileges") Then
                            RaiseLoggedEvent("Found Door Side that Genetec User does not have access to. Skipping Guid- " & sideGUID.ToString(), LOG_TYPE.INFO_DEBUG)
                            ' One unreadable side drops the whole door, not just that side.
                            Return Nothing
                        Else
                            Throw ex
                        End If
                    End Try
                    If ds.AccessPointSide = AccessPointSide.West Or ds.AccessPointSide = AccessPointSide.Front Then
                        ' external_data holds the entry side's Guid, while paired_external_data
                        ' holds the exit side's Device Guid.
                        doorData.external_data = ds.Guid.ToString()
                        doorData.external_entry_reader_id = g_dbConn.GetIDFromField(GetExternalIDPrefix() & sideGUID.ToString(), "readers", "external_id", -1, conn:=conn, trans:=trans)
                    ElseIf ds.AccessPointSide = AccessPointSide.East Or ds.AccessPointSide = AccessPointSide.Back Then
                        doorData.paired_external_data = ds.Device.ToString()
                        doorData.external_exit_reader_id = g_dbConn.GetIDFromField(GetExternalIDPrefix() & sideGUID.ToString(), "readers", "external_id", -1, conn:=conn, trans:=trans)

                    End If
                Next
                ' The zones are read back from an existing doors row with the same external ID, so
                ' zone assignments already stored there carry over. With -1 passed as the default
                ' and NullToInteger turning a null into -1, a missing value ends as -1.
                doorData.zone_1_id = NullToInteger(g_dbConn.GetFieldFromField(doorData.external_id, "doors", "zone_1_id", -1, conn:=conn, trans:=trans), -1)
                doorData.zone_2_id = NullToInteger(g_dbConn.GetFieldFromField(doorData.external_id, "doors", "zone_2_id", -1, conn:=conn, trans:=trans), -1)
            End If
        End If
        Return doorData
    End Function
    ''' <summary>
    ''' A null cardholder is logged as critical and returns Nothing. Start and end dates are copied
    ''' only for Date or DateTime activation and expiration types. When Status is Nothing, dates,
    ''' custom fields and visitor handling are all skipped and only the ID and names are returned.
    ''' </summary>
    Private Function GenetecMapUser(c As Cardholder, cfs2 As Genetec.Sdk.Entities.CustomFields.ICustomFieldService) As Ralvaria.Models.UserData
        If c Is Nothing Then
            RaiseLoggedEvent("Failed to map Cardholder.  Cardholder is nothing.", LOG_TYPE.ERR_CRIT)
            Return Nothing
        Else
            Dim cUserData As New Ralvaria.Models.UserData

            cUserData.external_id = GetExternalIDPrefix() & c.Guid.ToString()
            cUserData.first_name = c.FirstName
            cUserData.last_name = c.LastName
            If Not c.Status Is Nothing Then
                If c.Status.ActivationType = ActivationType.Date OrElse c.Status.ActivationType = ActivationType.DateTime Then
                    cUserData.start_date = c.Status.ActivationDate
                End If
                If c.Status.ExpirationType = ExpirationType.Date OrElse c.Status.ExpirationType = ExpirationType.DateTime Then
                    cUserData.end_date = c.Status.ExpirationDate
                End If

                'Get Access Rules - User groups are now mapped from the Ralvaria Groups standpoint.
                Dim grps As ReadOnlyCollection(Of Guid) = c.AccessRules
                'Get Parents - There is no Parent Child Organization in Ralvaria any longer.
                Dim prts As ReadOnlyCollection(Of Guid) = c.Parents


                'Custom Fields
                Dim htCustomFields As New Hashtable()
                Try
                    ' Each entry maps a cardholder field name to a target. A target containing
                    ' "(UDF" names a numbered user-defined column found by ParseUDFText; any other
                    ' target names a UserData member, which is set through SetUserCustomField.
                    If Me.customUserFields IsNot Nothing AndAlso Me.customUserFields.Count > 0 Then
                        For Each key In customUserFields.Keys
                            Dim fieldname As String = key
                            Dim fieldvalue As String = customUserFields(key)

                            If Not String.IsNullOrEmpty(fieldname) AndAlso Not String.IsNullOrEmpty(fieldvalue) Then
                                If fieldvalue.Contains("(UDF") Then
                                    Dim udftext As String = ParseUDFText(fieldvalue)
                                    If Not String.IsNullOrEmpty(udftext) Then
                                        Dim udfcolumn As Integer = -1
                                        ' If the parsed text is not numeric, TryParse sets
                                        ' udfcolumn to 0, so the value is stored under column 0.
                                        Integer.TryParse(udftext, udfcolumn)

                                        'Check if it is a property field value 
                                        Dim p = c.GetType().GetProperty(fieldname)
                                        If p IsNot Nothing Then
                                            udftext = Convert.ToString(p.GetValue(c, Reflection.BindingFlags.GetProperty, Nothing, Nothing, Nothing))
                                        ElseIf cfs2 IsNot Nothing Then
                                            udftext = cfs2.GetValue(fieldname, c.Guid)
                                        End If
                                        If udftext IsNot Nothing AndAlso Not String.IsNullOrEmpty(udftext) Then
                                            ' The hashtable is keyed by the integer column, so a
                                            ' later field mapped to the same column overwrites an
                                            ' earlier one.
                                            htCustomFields(udfcolumn) = udftext
                                        End If
                                    End If
                                Else
                                    Dim udftext = cfs2.GetValue(fieldname, c.Guid)
                                    If udftext IsNot Nothing Then
                                        Me.SetUserCustomField(GetType(Ralvaria.Models.UserData), cUserData, fieldvalue, udftext.ToString)
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' The hashtable is assigned only when it holds something, so with no UDF
                    ' values the member keeps its constructed value.
                    If htCustomFields.Count > 0 Then
                        cUserData.htCustomFields = htCustomFields
                    End If
                Catch ex As Exception
                    RaiseLoggedEvent("Failed to set Custom field for user: " & cUserData.first_name & " " & cUserData.last_name, LOG_TYPE.ERR_CRIT)
                End Try

                ' For visitors, Arrival and Departure overwrite any dates taken from Status and
                ' are converted to local time. The escort, when set, becomes host_id through a
                ' users lookup, which runs without the caller's connection and transaction. A
                ' failure here is only a warning, and the user is still returned.
                If TypeOf c Is Visitor Then
                    cUserData.is_visitor = True
                    Try
                        Dim cVisitor As Visitor = CType(c, Visitor)
                        If Not cVisitor Is Nothing Then
                            If cVisitor.Escort <> Nothing Then cUserData.host_id = g_dbConn.GetIDFromField(GetExternalIDPrefix() & cVisitor.Escort.ToString(), "users", "external_id")
                            cUserData.start_date = NullToDate(cVisitor.Arrival).ToLocalTime()
                            cUserData.end_date = NullToDate(cVisitor.Departure).ToLocalTime()
                        End If
                        cUserData.end_date = NullToDate(cVisitor.Departure).ToLocalTime()
                    Catch ex As Exception
                        RaiseLoggedEvent("Failed to Update Visitor Escort and Start/End Date for visitor: " & cUserData.first_name & " " & cUserData.last_name, LOG_TYPE.WARNING)
                    End Try
                End If
            End If
            Return cUserData
        End If
    End Function

End Class
