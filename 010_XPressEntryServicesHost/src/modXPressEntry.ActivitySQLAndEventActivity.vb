' Builds the activity query used by the main view and saves event activity rows along with related
' checks and updates. GetActivitySQLForMainView only returns SQL text and picks its dialect from
' g_iConnType. SaveEventActivity runs its checks in order: cheap argument checks, then
' ValidateData against the database, then a duplicate lookup, then the insert.
' UpdateLastSeenInZone writes a user's latest seen time into user_occupancy. Every database
' routine takes an optional connection and transaction and passes them to each helper call, so the
' checks and writes can run inside the caller's transaction.
Imports System.Data
Imports System.Data.Odbc
Imports System.Security.Cryptography
Imports Ralvaria.Utilities.clsUtility
Imports Ralvaria.Utilities
Imports System.Net.Mail
Imports Ralvaria.Models
Imports Ralvaria.Alerts
Imports Newtonsoft.Json
Imports System.Data.Common
Imports Ralvaria.Email
Imports System.Web
Imports Ralvaria.DatabaseSync
Imports XPressReportsBackend
Imports XPressReports
Imports Ralvaria.Controls.HttpMultipartParser
Imports Ralvaria.DatabaseSync.ApiModels


Partial Public Module modXpressEntry


#Region "Vars"

#End Region

    ''' <summary>
    ''' Returns SQL text and does not execute it. A non-empty sWhere must already start with WHERE
    ''' and must be able to take "AND" directly after it, for example by ending in a space or a
    ''' closing parenthesis, because no separator is added. The same text goes into every branch, so
    ''' its column references must resolve there. The cutoff is converted to UTC and written as text
    ''' in the form yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Public Function GetActivitySQLForMainView(ByVal sWhere As String, ByVal dMoreRecentThan As Date, ByVal iRecordLimit As Integer) As String
        Dim sSQL As String = ""
        ' SQLite branch: four SELECTs cover badge swipes, verify scans, reader logins and reader
        ' logouts. They are joined with UNION, so identical rows collapse. ORDER BY and LIMIT 0,n
        ' (offset 0, n rows) apply to the combined result, not to each branch. Granted is 'True'
        ' when entry_granted is true, 'DENY' when notes are empty, and otherwise the notes text.
        If g_iConnType = DB_TYPES.SQLITE Then

            ' The same sWhere is added to all four UNION branches, so every branch defines the
            ' aliases ba, u, pictures, reader, door, c, z1 and end_zone; logins and logouts have no zone.
            sSQL = "SELECT ba.id as ba_id, CAST(pictures.tiny AS BLOB) as tiny, " &
              "CASE WHEN ba.entry_granted THEN 'True' WHEN ba.notes IS NULL or ba.notes = '' THEN 'DENY' ELSE ba.notes END as Granted, " &
              "u.id as id, " &
              " CASE WHEN u.id IS NULL THEN 'Unknown User' ELSE user_name END AS user_name, " &
              " door.name as door_name, " &
              "reader.name as reader_name, " &
              "z1.name as zone_start_name, " &
              " end_zone.name as zone_end_name, " &
              "c.name as 'Company', " &
              " ba.timestamp as timestamp, " &
              "ba.badge_no as badge_no," &
              "u.picture_id" &
              " FROM badge_activities ba " &
              " LEFT JOIN users u ON ba.user_id=u.id " &
              " LEFT JOIN pictures ON u.picture_id=pictures.id " &
              " LEFT JOIN zones z1 ON ba.zone_start_id=z1.id " &
              " LEFT JOIN zones end_zone ON ba.zone_end_id=end_zone.id " &
              " LEFT JOIN readers reader ON ba.reader_id=reader.id " &
              " LEFT JOIN doors door ON ba.door_id=door.id " &
              " LEFT JOIN companies c ON u.company_id=c.id " &
              IIf(Len(sWhere) = 0, "WHERE", sWhere & "AND") & " ba.deleted_at IS NULL AND" &
              " timestamp  >= datetime('" & dMoreRecentThan.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "')" &
              " UNION " &
              " SELECT ba.id as ba_id, CAST(pictures.tiny AS BLOB) as tiny, " &
              " CASE WHEN ba.entry_granted THEN 'True' WHEN ba.notes IS NULL or ba.notes = '' THEN 'DENY' ELSE ba.notes END as Granted, " &
              "u.id as id, " &
              " last_name " &
              " || ', ' || first_name || CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' || mi END AS user_name, " &
              " 'Verify Activity' as door_name, " &
              "reader.name as reader_name, " &
              "z1.name as zone_start_name, " &
              " z1.name as zone_end_name, " &
              "c.name as 'Company', " &
              " ba.timestamp as timestamp, " &
              "ba.badge_no as badge_no,u.picture_id" &
              " FROM verify_activities ba " &
              " LEFT JOIN users u ON ba.user_id=u.id " &
              " LEFT JOIN pictures ON u.picture_id=pictures.id " &
              " LEFT JOIN zones z1 ON ba.zone_id=z1.id " &
              " LEFT JOIN zones end_zone ON ba.zone_id=end_zone.id " &
              " LEFT JOIN readers reader ON ba.reader_id=reader.id " &
              " LEFT JOIN doors door on door.id = reader.door_id " &
              " LEFT JOIN companies c ON u.company_id=c.id " &
              IIf(Len(sWhere) = 0, "WHERE", sWhere & "AND") & " ba.deleted_at IS NULL AND" &
              " timestamp >= datetime('" & dMoreRecentThan.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "')" &
              " UNION " &
              " SELECT ba.id as ba_id, CAST(pictures.tiny AS BLOB) as tiny, " &
              "'True' as Granted, " &
              "u.id as id, " &
              " last_name " &
              " || ', ' || first_name || CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' || mi END AS user_name, " &
              " door.name as door_name, " &
              "reader.name as reader_name, " &
              "'Login' as zone_start_name, " &
              " '' as zone_end_name, " &
              "c.name as 'Company', " &
              " ba.logged_in_at as timestamp, " &
              "'' as badge_no,u.picture_id" &
              " FROM reader_activities ba " &
              " LEFT JOIN users u ON ba.user_id=u.id " &
              " LEFT JOIN pictures ON u.picture_id=pictures.id " &
              " LEFT JOIN doors as door ON ba.door_id=door.id " &
              " LEFT JOIN zones z1 ON 1 = 0 LEFT JOIN zones end_zone ON 1 = 0 " &
              " LEFT JOIN readers reader ON ba.reader_id=reader.id " &
              " LEFT JOIN companies c ON u.company_id=c.id " &
              IIf(Len(sWhere) = 0, "WHERE", sWhere & "AND") & " ba.logged_in_at IS NOT NULL AND " &
              " timestamp >= datetime('" & dMoreRecentThan.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "')" &
              " UNION " &
              " SELECT ba.id as ba_id, CAST(pictures.tiny AS BLOB) as tiny, " &
              "'True' as Granted, " &
              "u.id as id, " &
              " last_name " &
              " || ', ' || first_name || CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' || mi END AS user_name, " &
              " door.name as door_name, " &
              "reader.name as reader_name, " &
              "'Logout' as zone_start_name, " &
              " '' as zone_end_name, " &
              "c.name as 'Company', " &
              " ba.logged_out_at as timestamp, " &
              "'' as badge_no,u.picture_id " &
              "  FROM reader_activities ba " &
              " LEFT JOIN users u ON ba.user_id=u.id " &
              " LEFT JOIN pictures ON u.picture_id=pictures.id " &
              " LEFT JOIN doors as door ON ba.door_id=door.id " &
              " LEFT JOIN zones z1 ON 1 = 0 LEFT JOIN zones end_zone ON 1 = 0 " &
              " LEFT JOIN readers reader ON ba.reader_id=reader.id " &
              " LEFT JOIN companies c ON u.company_id=c.id " &
              IIf(Len(sWhere) = 0, "WHERE", sWhere & "AND") & " ba.logged_out_at IS NOT NULL AND " &
              " timestamp >= datetime('" & dMoreRecentThan.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "')" &
              " ORDER BY timestamp DESC LIMIT 0," & iRecordLimit

        ElseIf g_iConnType = DB_TYPES.SQLSERVER Then
            ' SQL Server branch: it reads badge_activities only, so verify scans and reader logins
            ' or logouts never appear here. Row count is capped with TOP rather than LIMIT. The
            ' WARN= test runs before entry_granted, so notes "WARN=Expired" give SUBSTRING from
            ' position 6, "Expired", and Granted becomes "Warning: Expired" even on a granted
            ' entry. The company column is named company_name, and ba.* adds every raw
            ' badge_activities column after the named ones.
            sSQL = "SELECT TOP " & iRecordLimit & " ba.id as ba_id, pictures.tiny " &
                " as tiny, " &
                "CASE WHEN ba.notes LIKE 'WARN=%' THEN 'Warning: ' + SUBSTRING(ba.notes,6,100) WHEN ba.entry_granted <> 0 THEN 'True' WHEN ba.notes IS NULL or ba.notes = '' THEN 'DENY' ELSE ba.notes END as Granted, " &
                "u.id as id, " &
                " CASE WHEN u.id IS NULL THEN 'Unknown User' ELSE user_name END AS user_name, " &
                " door.name as door_name, " &
                "reader.name as reader_name, " &
                "z1.name as zone_start_name, " &
                " end_zone.name as zone_end_name, " &
                "c.name as company_name, " &
                "ba.timestamp as timestamp, " &
                " ba.badge_no as badge_no" &
                ",u.picture_id" &
                ", ba.* " &
                " FROM badge_activities ba " &
                " LEFT JOIN users u ON ba.user_id=u.id " &
                " LEFT JOIN pictures ON u.picture_id=pictures.id " &
                " LEFT JOIN zones z1 ON ba.zone_start_id=z1.id " &
                " LEFT JOIN zones end_zone ON ba.zone_end_id=end_zone.id " &
                " LEFT JOIN readers reader ON ba.reader_id=reader.id " &
                " LEFT JOIN doors door ON ba.door_id=door.id " &
                " LEFT JOIN companies c ON u.company_id=c.id " &
                IIf(Len(sWhere) = 0, "WHERE", sWhere & "AND") & " ba.deleted_at IS NULL AND" &
                " ba.timestamp >= CAST('" & dMoreRecentThan.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "' AS DATETIME)" &
                " ORDER BY ba.timestamp DESC"
        End If

        ' Returns an empty string when the connection type is neither SQLite nor SQL Server.
        Return sSQL
    End Function

    ''' <summary>
    ''' Checks that each supplied id exists in its table, and -1 skips that check. After the first
    ''' failure, every later check is skipped because each one requires bValid = True. sErr is
    ''' assigned rather than appended, so it holds only that first failure. Returns True when every
    ''' supplied id exists or when all of them are -1.
    ''' </summary>
    Public Function ValidateData(ByVal iBadgeID As Integer, ByVal iReaderID As Integer, ByVal iDoorID As Integer, ByVal iZoneID_1 As Integer, ByVal iZoneID_2 As Integer, Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As System.Data.Common.DbTransaction = Nothing, Optional ByRef sErr As String = "") As Boolean
        Dim bValid As Boolean = True

        ' Example: iBadgeID = 5 with no such row gives COUNT 0, so bValid becomes False and sErr
        ' reads "Invalid Badge ID". The reader, door and zone queries then do not run.
        If iBadgeID <> -1 Then
            bValid = False
            If ExecuteScalarQuery("SELECT COUNT(id) FROM badges where id = " & iBadgeID, "", conn, trans, "") > 0 Then
                bValid = True
            End If
            If bValid = False Then sErr = "ValidateData: Invalid Badge ID"
        End If

        If iReaderID <> -1 And bValid = True Then
            bValid = False
            If ExecuteScalarQuery("SELECT COUNT(id) FROM readers where id = " & iReaderID, "", conn, trans, "") > 0 Then
                bValid = True
            End If
            If bValid = False Then sErr = "ValidateData: Invalid Reader ID"
        End If

        If iDoorID <> -1 And bValid = True Then
            bValid = False
            If ExecuteScalarQuery("SELECT COUNT(id) FROM doors where id = " & iDoorID, "", conn, trans, "") > 0 Then
                bValid = True
            Else
                bValid = False
            End If
            ' The door and zone messages build their label from g_Settings.NCDoor and
            ' g_Settings.NCZone instead of fixed words.
            If bValid = False Then sErr = "ValidateData: Invalid " & g_Settings.NCDoor & " ID"
        End If

        If iZoneID_1 <> -1 And bValid = True Then
            bValid = False
            If ExecuteScalarQuery("SELECT COUNT(id) FROM zones where id = " & iZoneID_1, "", conn, trans, "") > 0 Then
                bValid = True
            End If
            If bValid = False Then sErr = "ValidateData: Invalid Start " & g_Settings.NCZone & " ID"
        End If

        If iZoneID_2 <> -1 And bValid = True Then
            bValid = False
            If ExecuteScalarQuery("SELECT COUNT(id) FROM zones where id = " & iZoneID_2, "", conn, trans, "") > 0 Then
                bValid = True
            End If
            If bValid = False Then sErr = "ValidateData: Invalid End " & g_Settings.NCZone & " ID"
        End If
        Return bValid
    End Function


    ''' <summary>
    ''' The return type is not declared, so the result of UpdateRecord comes back as Object. The
    ''' FFFFFFF format keeps up to seven fractional digits and drops trailing zeros, so a fraction
    ''' of .1230000 is written as .123.
    ''' </summary>
    Public Function UpdateLastSeenInZone(iUserId As Integer, dTimestamp As Date, Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As DbTransaction = Nothing, Optional ByRef sErr As String = "")
        Dim last_seen_timestamp = Format(dTimestamp.ToUniversalTime, "yyyy-MM-dd HH:mm:ss.FFFFFFF")
        Dim db_fields As New List(Of String)
        Dim db_values As New List(Of Object)

        db_fields.Add("last_seen_timestamp")
        db_values.Add(last_seen_timestamp)
        db_fields.Add("updated_at")
        db_values.Add(HelperFunctions.UtcNowForDBInsert)
        ' Matches the user_occupancy row whose id equals the user id. Passing conn and trans lets
        ' this update join the caller's transaction.
        Return UpdateRecord(db_fields, db_values, "user_occupancy", g_sConn, "WHERE id = " & iUserId, 0, conn, trans, sErr, False)

    End Function




    ''' <summary>
    ''' Saves one event activity and returns True on success, with the new row id in iInsertedID.
    ''' sErr gathers a running log and also gets lines on success ("Record Inserted") and on dropped
    ''' duplicates, so text in sErr does not by itself mean failure.
    ''' </summary>
    Public Function SaveEventActivity(ByVal iEventID As Integer, ByVal iUserID As Integer, ByVal sUserName As String, ByVal iBadgeID As Integer, ByVal sBadgeNo As String, ByVal bValid As Boolean, ByVal iReaderID As Integer, ByVal iZoneID As Integer, ByVal sUnixTimeStamp As String, ByVal sMessage As String, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String, ByVal sFullData As String, ByRef iInsertedID As Integer) As Boolean

        Dim bSuccess As Boolean
        Dim sSQL As String = ""
        Dim iValid As Integer
        iValid = If(bValid, 1, 0)
        ' These early rejections need no database access and return before any connection is used.
        If iReaderID = -1 Then
            sErr &= vbCrLf & sBadgeNo & ": Reader is not a valid reader"
            bSuccess = False
            Return bSuccess
        End If
        ' Only the length is checked, against the 19 characters of "yyyy-MM-dd HH:mm:ss". So a
        ' shorter value, such as a ten-digit epoch number, is rejected, while any string of 19 or
        ' more characters passes.
        If sUnixTimeStamp.Length < "yyyy-MM-dd HH:mm:ss".Length Then
            sErr &= vbCrLf & sBadgeNo & ": Timestamp is invalid"
            bSuccess = False
            Return bSuccess
        End If

        ' An unknown user (-1) is allowed only when a non-blank badge number is given.
        If iUserID = -1 Then
            If sBadgeNo.Trim = "" Then
                sErr &= vbCrLf & sBadgeNo & ": User is not a valid user and no badge specified"
                bSuccess = False
                Return bSuccess
            End If
        End If
        Try
            ' Door and end zone are passed as -1, so only badge, reader and start zone are
            ' checked, and a badge id of -1 skips the badge check as well. ValidateData overwrites
            ' sErr when a check fails.
            bSuccess = ValidateData(iBadgeID, iReaderID, -1, iZoneID, -1, conn, trans, sErr)
            If bSuccess Then
                'See if record exists

                Dim sSQLCheck As String = "SELECT id FROM event_activities WHERE (event_id=" & iEventID & ") AND (badge_id=" & iBadgeID & ") AND (reader_id=" & iReaderID & ") AND (valid=" & iValid & ") AND (zone_id=" & iZoneID & ") AND (timestamp = @timestamp) AND (user_id=" & iUserID & ") LIMIT 1"
                ' The duplicate test compares every key column plus the timestamp text, which is
                ' sent as a parameter so its exact string is matched.
                Dim checkParams As New List(Of DbParameter)
                checkParams.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                ' On a duplicate, Exit Try leaves bSuccess at True from ValidateData. The function
                ' then returns success without inserting, and iInsertedID is left unchanged.
                If DoRecordsExist(sSQLCheck, checkParams, conn, trans, "") Then
                    sErr = sErr & vbCrLf & "Duplicate entry....drop it, but return success"
                    Exit Try
                End If

                ' created_at and updated_at get the same UTC instant.
                Dim dtNow As DateTime = HelperFunctions.UtcNowForDBInsert
                Dim params As New List(Of DbParameter)
                params.Add(NewDbParameter("event_id", DbType.Int32, iEventID, -1))
                params.Add(NewDbParameter("user_id", DbType.Int32, iUserID, -1))
                params.Add(NewDbParameter("user_name", DbType.String, sUserName, -1))
                params.Add(NewDbParameter("badge_id", DbType.Int32, iBadgeID, -1))
                params.Add(NewDbParameter("badge_no", DbType.String, sBadgeNo, -1))
                params.Add(NewDbParameter("valid", DbType.Boolean, bValid, -1))
                params.Add(NewDbParameter("invalid_reason", DbType.String, sMessage, -1))
                params.Add(NewDbParameter("reader_id", DbType.Int32, iReaderID, -1))
                params.Add(NewDbParameter("zone_id", DbType.Int32, iZoneID, -1))
                params.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                params.Add(NewDbParameter("created_at", DbType.DateTime, dtNow, -1))
                params.Add(NewDbParameter("updated_at", DbType.DateTime, dtNow, -1))
                sSQL = "INSERT INTO event_activities (event_id,user_id,user_name,badge_id,badge_no,valid,invalid_reason, reader_id,zone_id,timestamp,created_at,updated_at) VALUES (@event_id,@user_id,@user_name,@badge_id,@badge_no,@valid,@invalid_reason, @reader_id,@zone_id,@timestamp,@created_at,@updated_at)"


                ' A connection is opened here only when the caller supplied none, and it is closed
                ' and disposed after the insert. A caller-supplied connection is left open.
                Dim bMadeConn As Boolean = False
                If conn Is Nothing Then
                    bMadeConn = True
                    conn = NewDBConnection(g_sConn, DB_TYPES.UNKNOWN)
                    conn.Open()
                End If
                If ExecuteNonQuery(sSQL, params, sErr, conn, trans) > 0 Then
                    sErr = sErr & vbCrLf & "Record Inserted : " & sSQL
                    bSuccess = True
                    ' The new id is read on the same connection and transaction, using
                    ' SQL_LAST_INSERTED_IDENTITY for this connection, so the lookup is bound to
                    ' this insert's session.
                    iInsertedID = ExecuteScalarQuery(SQL_LAST_INSERTED_IDENTITY(conn), g_sConn, conn, trans, "")
                Else
                    sErr = sErr & vbCrLf & "SQL did not insert entry : " & sSQL
                    bSuccess = False
                End If
                If bMadeConn = True Then
                    conn.Close()
                    conn.Dispose()
                    conn = Nothing
                End If

            End If
        Catch ex As Exception
            ' Any exception from validation, the duplicate check or the insert ends in False, with
            ' the message and the last SQL text appended to sErr.
            bSuccess = False
            sErr = sErr & vbCrLf & "Save Event Activity : " & ex.Message & " : " & sSQL
        End Try
        Return bSuccess
    End Function

End Module
