' Helper routines for the entry service module. They read one setting from a reader's profile,
' falling back to the profile named "Default", check role permissions and badge-number clashes,
' and build CSV text for zone occupancy and occupant lists. Many functions take an optional
' connection and transaction and pass them on to modDatabase, so callers can run them inside an
' open transaction or against another database. IsBadgeNumberInUse also uses that connection's
' type to choose its SQL dialect. Other helpers turn a filter combo index into a label or a start
' time, format last-updated timestamps and build an image's storage path.
Imports Ralvaria.Alerts
Imports Ralvaria.RFID
Imports System.Data.Common
Imports System.Data.SQLite
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities
Imports Ralvaria.Forms
Imports BCrypt.Net
Imports Ralvaria.Email
Imports System.Web
Imports Newtonsoft.Json
Imports Ralvaria.DatabaseSync

Partial Public Module modXpressEntry


#Region "Reader Profile"

    ''' <summary>
    ''' Turns the text into bytes with StringToByteArray and returns them as Base64; Nothing is read
    ''' as an empty string first, and a null byte array or any exception gives "".
    ''' </summary>
    Private Function Base64ForReaderProfile(ByVal sValue As String) As String
        Base64ForReaderProfile = ""
        Try
            Dim ba() As Byte = Nothing
            StringToByteArray(NullToString(sValue), ba)
            If ba IsNot Nothing Then
                Base64ForReaderProfile = Convert.ToBase64String(ba)
            End If
        Catch ex As Exception
            Base64ForReaderProfile = ""
        End Try
    End Function

    ''' <summary>
    ''' Nothing or an empty array returns "" rather than the Base64 of zero bytes; any exception
    ''' also gives "".
    ''' </summary>
    Private Function Base64ForReaderProfile(ByVal ba As Byte()) As String
        Base64ForReaderProfile = ""
        Try
            If ba IsNot Nothing AndAlso ba.Length > 0 Then
                Base64ForReaderProfile = Convert.ToBase64String(ba)
            End If
        Catch ex As Exception
            Base64ForReaderProfile = ""
        End Try
    End Function

    ' Free text is sent as it reads, with a comma turned into ";" and a line break into a space,
    ' as the zone list does with zone names, so the text stays one field of its row.
    Private Function TextForReaderProfile(ByVal sValue As String) As String
        ' vbCrLf is replaced before vbCr and vbLf, so a CR-LF pair becomes one space rather than
        ' two.
        Return NullToString(sValue).Replace(",", ";").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function

    ''' <summary>
    ''' Null and non-numeric input are handled through NullToDouble; if that conversion throws, the
    ''' text stays "0".
    ''' </summary>
    Private Function FormatDoubleForReaderProfile(ByVal obj As Object) As String
        Dim sValue As String = "0"
        Try
            sValue = NullToDouble(obj).ToString
        Catch ex As Exception

        End Try
        ' A culture with a decimal comma would write 1.5 as "1,5", which would split into two CSV
        ' fields; the swap gives "1.5" whatever the culture.
        sValue = sValue.Replace(",", ".")
        Return sValue
    End Function
    ''' <summary>
    ''' No return type is declared, so the raw column value comes back as Object, DBNull included.
    ''' The lookup chain is the reader's profile_id, then the reader_profiles row with that id, then
    ''' the row named "Default".
    ''' </summary>
    Public Function GetReaderSetting(ByVal iReaderID As Integer, ByVal sFieldName As String,
                                     Optional ByVal conn As DbConnection = Nothing,
                                     Optional ByVal trans As DbTransaction = Nothing)
        ' Holds the id as text; "-1" and "" are both treated as no profile, so the lookup by id is
        ' skipped.
        Dim iProfileID As String = modDatabase.GetFieldFromID(iReaderID, "readers", "profile_id", "", conn, trans)
        Dim dr As DataRowCollection = Nothing

        If iProfileID <> "-1" AndAlso iProfileID <> "" Then
            'Try Reader Profile specified for reader (could be default if not set or failed to retrieve)
            dr = modDatabase.GetDataRows("reader_profiles", "id", iProfileID, conn, trans)
        End If
        If dr Is Nothing OrElse dr.Count = 0 Then
            'If no profile specified or the profile hasn't been found (ie it's been deleted), try the default profile.
            dr = modDatabase.GetDataRows("reader_profiles", "name", "Default", conn, trans)
        End If
        'If the default profile or the reader's profile can't be found assume the worst & abort.
        If dr IsNot Nothing AndAlso dr.Count > 0 Then
            ' Only the first matching row is read; sFieldName must be a column of reader_profiles,
            ' or the DataRow indexer throws.
            Return dr(0)(sFieldName)
        Else
            ' Callers get an exception, not a default value, when neither profile row exists, so
            ' they must catch it.
            Throw New Exception("Bad Reader Profile")
        End If
    End Function

#End Region

    ''' <summary>
    ''' True only when a role with this id exists and its is_admin reads true through NullToBoolean;
    ''' an unknown id gives False.
    ''' </summary>
    Public Function SelectedRoleIsAdmin(sSelectedRoleID As String, Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As DbTransaction = Nothing) As Boolean
        Dim dR As DataRowCollection = modDatabase.GetDataRows("roles", "id", sSelectedRoleID, conn, trans)
        If dR.Count > 0 AndAlso NullToBoolean(dR(0)("is_admin")) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any one of edit, view, enter/exit-users or admin makes a login necessary; the checks stop at
    ''' the first flag that is true, and an unknown id or all flags false returns False.
    ''' </summary>
    Public Function SelectedRoleNeedsLogin(sSelectedRoleID As String, Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As DbTransaction = Nothing) As Boolean
        Dim dR As DataRowCollection = modDatabase.GetDataRows("roles", "id", sSelectedRoleID, conn, trans)
        If dR.Count > 0 Then
            If NullToBoolean(dR(0)("can_edit_records")) Then
                Return True
            End If
            If NullToBoolean(dR(0)("can_view_records")) Then
                Return True
            End If
            If NullToBoolean(dR(0)("can_enter_exit_users")) Then
                Return True
            End If
            If NullToBoolean(dR(0)("is_admin")) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unlike the two checks above, this one looks the role up by name, not id, and runs on
    ''' modDatabase's default connection with no transaction. Either can_edit_records or is_admin
    ''' allows editing.
    ''' </summary>
    Public Function SelectedRoleCanEdit(ByVal sSelectedRole As String) As Boolean
        Dim dR As DataRowCollection = modDatabase.GetDataRows("roles", "name", sSelectedRole)
        If dR.Count > 0 Then
            If NullToBoolean(dR(0)("can_edit_records")) Then
                Return True
            End If
            If NullToBoolean(dR(0)("is_admin")) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when a live badge row with this number belongs to a live user. sErr receives any error
    ''' text from DoRecordsExist.
    ''' </summary>
    Public Function IsBadgeNumberInUse(sBadge As String, sUserID As String, ByRef sErr As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Boolean
        Dim colParams As List(Of System.Data.Common.DbParameter) = New List(Of System.Data.Common.DbParameter)
        colParams.Add(modDatabase.NewDbParameter("badge_no", DbType.String, sBadge))

        Dim SQL As String = ""
        Dim iConnType As Ralvaria.DatabaseSync.modDatabase.DB_TYPES = Ralvaria.DatabaseSync.modDatabase.g_iConnType
        ' A connection passed in decides the dialect over the global g_iConnType, because it may
        ' be a different database from the main one. SQLite takes LIMIT 1 in the subquery, and SQL
        ' Server takes TOP 1.
        If TypeOf conn Is SQLiteConnection Then
            'We have been passed an alternative connection so it may mean the sync service is running
            iConnType = Ralvaria.DatabaseSync.modDatabase.DB_TYPES.SQLite
        ElseIf TypeOf conn Is SqlClient.SqlConnection Then
            iConnType = Ralvaria.DatabaseSync.modDatabase.DB_TYPES.SQLServer
        End If
        If iConnType = Ralvaria.DatabaseSync.modDatabase.DB_TYPES.SQLite Then
            ' Skips soft-deleted badges, badges with no user or a user id of 0 or below, and
            ' badges whose user row has deleted_at set.
            SQL = "SELECT * FROM badges WHERE deleted_at IS NULL AND (badge_no= @badge_no) AND user_id IS NOT NULL AND user_id > 0 AND (select deleted_at from users where users.id = badges.user_id LIMIT 1) IS NULL "
        Else
            SQL = "SELECT * FROM badges WHERE deleted_at IS NULL AND (badge_no= @badge_no) AND user_id IS NOT NULL AND user_id > 0 AND (select TOP 1 deleted_at from users where users.id = badges.user_id) IS NULL "
        End If

        ' Leaving out the user's own badges means re-saving a user with their current badge does
        ' not count as a clash. Val turns the id text into a number, and non-numeric text becomes
        ' 0.
        If sUserID <> "" Then
            SQL += " AND user_id <> @user_id"
            colParams.Add(modDatabase.NewDbParameter("user_id", DbType.Int32, Val(sUserID)))
        End If
        Return DoRecordsExist(SQL, colParams, conn, trans, sErr)

    End Function
    ''' <summary>
    ''' Polls every 500 ms until the process exits, then returns True; False comes only when
    ''' starting or waiting throws. The exit code is never read.
    ''' </summary>
    Public Function ExecuteBatchFile(ByVal batchFileName As String, ByVal argumentsToBatchFile() As String, Optional ByRef sErr As String = "") As Boolean
        ExecuteBatchFile = False
        Try
            Dim colArguments As String = String.Empty
            If argumentsToBatchFile IsNot Nothing Then
                For i As Integer = 0 To argumentsToBatchFile.Length - 1
                    ' Each argument gets a leading space and no quoting, so {"a","b c"} is sent as
                    ' " a b c", and the second argument arrives as two.
                    colArguments += " "
                    colArguments += argumentsToBatchFile(i)
                Next
            End If
            Using oProc As Process = Process.Start(batchFileName, colArguments)
                Do Until oProc.HasExited
                    oProc.WaitForExit(500)
                Loop

                If oProc.HasExited Then
                    ' really awful command line tools related to SSP-KU program does not return error 
                    ' codes to OS  so we just have to trust it worked
                End If
            End Using
            ExecuteBatchFile = True
        Catch ex As Exception
            ExecuteBatchFile = False
        End Try

    End Function

    ''' <summary>
    ''' Counts zones that are not deleted, not marked outside, and have at least one live
    ''' user_occupancy row pointing at them.
    ''' </summary>
    Public Function GetActiveZoneCount(Optional ByVal sZone As String = "12345644564646464") As Integer
        If sZone = "12345644564646464" Then
            sZone = GetLocalizedResource("frmMain_11382_All_") & g_Settings.NCPluralZone
        End If


        Try
            GetActiveZoneCount = modDatabase.ExecuteScalarQuery("SELECT COUNT(*) from zones where deleted_at IS NULL AND 
                                      (select COUNT(current_zone_id) from user_occupancy where user_occupancy.current_zone_id=zones.id and user_occupancy.deleted_at IS NULL ) > 0 
                                       AND zone_outside <> 1")
        Catch ex As Exception
            ' Any query failure jumps to GoNull, so the caller gets 0 rather than an exception.
            GoTo GoNull
        End Try
        Exit Function


GoNull:
        Return 0
    End Function

    ''' <summary>
    ''' Indexes 0 to 6 map to localized labels; any other index gets the one-day label, the same
    ''' window ConvertCboFilterIndexToDate uses for unknown indexes.
    ''' </summary>
    Public Function GetNameFromCboFilterIndex(ByVal iIndex As Integer) As String
        GetNameFromCboFilterIndex = ""
        Select Case iIndex
            Case 0
                GetNameFromCboFilterIndex = GetLocalizedResource("modXpressEntry_1102_5_Minutes")
            Case 1
                GetNameFromCboFilterIndex = GetLocalizedResource("modXpressEntry_1104_15_Minutes")
            Case 2
                GetNameFromCboFilterIndex = GetLocalizedResource("modXpressEntry_1106_Hour")
            Case 3
                GetNameFromCboFilterIndex = GetLocalizedResource("modXpressEntry_1108_4_Hours")
            Case 4
                GetNameFromCboFilterIndex = GetLocalizedResource("modXpressEntry_1110_12_Hours")
            Case 5
                GetNameFromCboFilterIndex = GetLocalizedResource("modXpressEntry_1112_Day")
            Case 6
                GetNameFromCboFilterIndex = GetLocalizedResource("modXpressEntry_1114_7_Days")
            Case Else
                GetNameFromCboFilterIndex = GetLocalizedResource("modXpressEntry_1112_Day")
        End Select
    End Function

    ''' <summary>
    ''' Returns the start of the window for the same index as GetNameFromCboFilterIndex: for
    ''' example, index 3 called at 14:00 gives 10:00 that day. Out-of-range indexes go back one day.
    ''' </summary>
    Public Function ConvertCboFilterIndexToDate(ByVal iIndex As Integer) As DateTime
        Select Case iIndex
            Case 0
                ConvertCboFilterIndexToDate = DateAdd(DateInterval.Minute, -5, DateTime.Now)
            Case 1
                ConvertCboFilterIndexToDate = DateAdd(DateInterval.Minute, -15, DateTime.Now)
            Case 2
                ConvertCboFilterIndexToDate = DateAdd(DateInterval.Hour, -1, DateTime.Now)
            Case 3
                ConvertCboFilterIndexToDate = DateAdd(DateInterval.Hour, -4, DateTime.Now)
            Case 4
                ConvertCboFilterIndexToDate = DateAdd(DateInterval.Hour, -12, DateTime.Now)
            Case 5
                ConvertCboFilterIndexToDate = DateAdd(DateInterval.Day, -1.0, DateTime.Now)
            Case 6
                ConvertCboFilterIndexToDate = DateAdd(DateInterval.Day, -7, DateTime.Now)
            Case Else
                ConvertCboFilterIndexToDate = DateAdd(DateInterval.Day, -1.0, Now)
        End Select
        Return ConvertCboFilterIndexToDate
    End Function

    ''' <summary>
    ''' Finds the last "(" and keeps the text up to two characters before it, dropping the bracket
    ''' and the character in front of it. For example, "Lobby (3)" has "(" at position 7, so Left(…,
    ''' 5) gives "Lobby". Text with no "(" is returned as it is.
    ''' </summary>
    Public Function TrimOffOccupancy(sText As String)
        Dim iLoc As Integer = InStrRev(sText, "(", , CompareMethod.Text)
        If iLoc = 0 Then Return sText
        Return Left(sText, iLoc - 2)
    End Function

    Public Function BuildOccupantsCSVString(ByVal sZoneID As String) As String
        Dim sOutputString As String = ""
        Dim sSelect As String = "zones.zone_outside <> 1 AND user_occupancy.deleted_at IS NULL"
        ' "all_equipment" and "" both mean every zone and are turned into "-1", which the filters
        ' below treat as no zone filter.
        If sZoneID = "all_equipment" OrElse sZoneID = "" Then sZoneID = "-1"
        ' CLng(Val(...)) turns the zone id into a number, so only digits reach the SQL text.
        If Not (sZoneID = "-1" Or String.IsNullOrEmpty(sZoneID)) Then sSelect &= " AND current_zone_id = " & CLng(Val(sZoneID)).ToString
        ' timespan is the number of seconds since the occupant's current_zone_timestamp, worked
        ' out with SQLite's strftime. Users join user_occupancy on the same id, and outside zones
        ' and deleted occupancy rows are excluded.
        Dim sSQL As String = "SELECT zones.id as zone_id, CASE WHEN zones.name is not NULL THEN zones.name ELSE 'Not Found' END as current_zone ,users.first_name, users.last_name, user_occupancy.current_zone_id, strftime('%s','now') - strftime('%s',user_occupancy.current_zone_timestamp) as timespan 
      FROM USERS INNER JOIN user_occupancy on user_occupancy.id=users.id 
      LEFT JOIN zones on user_occupancy.current_zone_id = zones.id WHERE " & sSelect & " ORDER BY current_zone_timestamp DESC, name ASC"
        Dim dr As DataRowCollection
        Dim sErr As String = ""
        dr = modDatabase.GetDataRowsBySQL(sSQL,, ,
                                             sErr)
        Try
            sOutputString = "Time In " & g_Settings.NCZone & ",Employee" & vbNewLine

            If dr.Count > 0 Then
                For i As Integer = 0 To dr.Count - 1
                    ' Repeats the zone filter in memory on current_zone_id; "-1" lets every row
                    ' through.
                    If sZoneID = "-1" OrElse dr(i)("current_zone_id") = sZoneID Then 'Filter by zone - all_equipment has been handled already above
                        Dim tSpan As TimeSpan
                        Try
                            ' A null timespan becomes -1 second through NullToInteger's fallback;
                            ' if building the TimeSpan throws, zero is used.
                            tSpan = New TimeSpan(0, 0, NullToInteger(dr(i)("timespan"), -1))
                        Catch ex As Exception
                            tSpan = New TimeSpan(0)

                        End Try
                        ' Whole days are folded into the hours so the value never wraps at 24: for
                        ' example, 93784 s is 1 day, 2 h, 3 min, 4 s, giving "26:03:04".
                        Dim sTimeSpan As String = (tSpan.Hours + tSpan.Days * 24).ToString & ":" & tSpan.Minutes.ToString("0#") & ":" & tSpan.Seconds.ToString("0#")
                        sOutputString += sTimeSpan & "," & dr(i)("first_name") & " " & dr(i)("last_name") & vbNewLine
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure while building the rows replaces the whole output, header included, with
            ' the localized error text.
            sOutputString = GetLocalizedResource("modXpressEntry_1208_Error_loading_from_database")
        End Try


        Return sOutputString
    End Function

    ''' <summary>
    ''' sSelect is a raw SQL condition added after WHERE. iNumRecords is set to 0 first and then to
    ''' the row count. The header is written only when there are rows and bPrintHeaders is set, and
    ''' it lists zone_occupancy before parent_zone_id, the same order as each row.
    ''' </summary>
    Public Function BuildZoneCSVStringFromDT(ByRef iNumRecords As Integer, Optional bPrintHeaders As Boolean = True, Optional ByVal sSelect As String = "", Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As DbTransaction = Nothing) As String
        Dim sReturnString As String = ""
        If sSelect <> "" Then
            sSelect = " WHERE " & sSelect
        End If

        iNumRecords = 0
        Dim SQL As String = "SELECT id,name,zone_outside,is_muster_point,is_hazard_area,parent_zone_id,deleted_at,
                                                      (SELECT COUNT(id) from user_occupancy where user_occupancy.deleted_at IS NULL AND current_zone_id=zones.id) as zone_occupancy

                                                      FROM zones " & sSelect
        Dim dt As DataRowCollection

        Dim sErr As String = ""
        dt = modDatabase.GetDataRowsBySQL(SQL, conn, trans, sErr)
        Try
            iNumRecords = dt.Count
            If dt.Count > 0 Then
                If bPrintHeaders Then sReturnString = "id,name,zone_outside,is_muster_point,is_hazard_area,zone_occupancy,parent_zone_id,deleted_at" & vbNewLine
                ' Called with -1 and the same connection and transaction before the rows are
                ' written; the occupancy numbers in the CSV come from the query's own subquery.
                Call GetZoneOccupancy(-1, conn, trans)
                For i = 0 To dt.Count - 1
                    ' Commas in zone names become ";" to keep one field per column; the other
                    ' columns are written as they come from the row.
                    sReturnString += dt(i)("id") & "," & Ralvaria.Utilities.NullToString(dt(i)("name"), "").Replace(",", ";") & "," & dt(i)("zone_outside") _
                        & "," & dt(i)("is_muster_point") & "," & dt(i)("is_hazard_area") & "," & dt(i)("zone_occupancy") _
                        & "," & dt(i)("parent_zone_id") & "," & dt(i)("deleted_at") & vbNewLine
                Next
            End If
        Catch ex As Exception
            ' Unlike the occupant list, this error text is not localized, and iNumRecords keeps
            ' the count already set.
            sReturnString = "Error loading from database"
        End Try
        BuildZoneCSVStringFromDT = sReturnString
    End Function

    ''' <summary>
    ''' Returns the newest sField value in sTable as "yyyy-MM-dd HH:mm:ss.FFFFFFF". sUpdatedWhere
    ''' goes between the table name and ORDER BY, so it must start with its own WHERE. A null or
    ''' unparsable value gives the 1970-01-01 date, and no rows or a failed query give "".
    ''' </summary>
    Public Function GetLastUpdatedSingle(ByVal sTable As String, Optional sField As String = "updated_at", Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As DbTransaction = Nothing, Optional ByVal sUpdatedWhere As String = "") As String
        Dim stopWatch As New Stopwatch()
        stopWatch.Start()
        Dim sSQL As String = "SELECT " & sField & " FROM " & sTable & sUpdatedWhere & " ORDER BY " & sField & " DESC LIMIT 1"
        Dim dt As DataRowCollection
        Dim sErr As String = ""
        dt = modDatabase.GetDataRowsBySQL(sSQL, conn, trans, sErr)

        If dt IsNot Nothing AndAlso dt.Count > 0 Then
            Dim obj As Object = dt(0)(sField)
            Try
                If obj Is DBNull.Value Then
                    Return Format(New Date(1970, 1, 1), "yyyy-MM-dd HH:mm:ss.FFFFFFF")
                ElseIf TypeOf obj Is Date Then
                    Return Format(obj, "yyyy-MM-dd HH:mm:ss.FFFFFFF")
                Else
                    ' A value that is not already a Date is converted to text and parsed, so a
                    ' date stored as text still sorts and formats; a parse failure falls through
                    ' to the 1970 default.
                    Return Format(Date.Parse(obj), "yyyy-MM-dd HH:mm:ss.FFFFFFF")
                End If
            Catch ex As Exception
                Return Format(New Date(1970, 1, 1), "yyyy-MM-dd HH:mm:ss.FFFFFFF")
            End Try

        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The parameter sTable is used as the column name in the first row; NullToDate converts that
    ''' value before it is formatted in the same layout as GetLastUpdatedSingle. No rows gives "".
    ''' </summary>
    Public Function GetLastUpdatedFromDataTable(ByVal sTable As String, ByVal dt As DataTable) As String
        If dt IsNot Nothing AndAlso dt.Rows IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Return Format(NullToDate(dt.Rows(0)(sTable)), "yyyy-MM-dd HH:mm:ss.FFFFFFF")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Spreads images over 256 subfolders keyed by id Mod 256, padded to three digits. For example,
    ''' id 1000 with header "users" gives 1000 Mod 256 = 232, a location of "images/users/232/", a
    ''' subfolder of "232" and a return value of "1000.jpg".
    ''' </summary>
    Public Function GetPictureLocation(ByVal iImageID As Integer, ByVal sImageHeader As String, ByRef sImageLocation As String, ByRef sSubDir As String) As String
        Dim sPath As String = "images/" & sImageHeader & "/"
        Dim iSubDir As Integer = iImageID Mod 256
        sSubDir = iSubDir.ToString.PadLeft(3, "0")
        sImageLocation = sPath & sSubDir & "/"
        GetPictureLocation = iImageID & ".jpg"
    End Function

End Module
