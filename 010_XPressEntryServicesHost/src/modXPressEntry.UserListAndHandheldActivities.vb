' Fills a list control with users matching a search text, builds display names from placeholder
' tokens, maps the running OS to an enum, and records reader and handheld events such as alerts,
' messages, logins, logouts, failed logins and item movements. Most Save functions follow one
' path: reject -1 ids or a timestamp shorter than 19 characters, check the ids with ValidateData,
' look for an existing row with the same timestamp and drop it as a duplicate while still
' returning True, then insert or update with created_at and updated_at set to the current UTC
' time. Each takes the caller's connection and transaction, so its writes join the caller's unit
' of work, and each reports what happened through sErr. Two small helpers inspect request query
' strings and build a "latest updated_at" subquery.
Imports System.Security.Cryptography
Imports System.Data.SQLite
Imports System.Web
Imports System.Data.Common

Imports Ralvaria.DatabaseSync.modDatabase
Imports System.Threading
Imports System.ServiceModel.Description
Imports Ralvaria.Models
Imports Ralvaria.Alerts
Imports Ralvaria.ScheduleTimer
Imports System.Net.Mail
Imports Ralvaria.SharedSerialDataModels.Utility
Imports Ralvaria.SharedSerialDataModels.Messaging
Imports Ralvaria.SharedSerialDataModels.Reader
Imports Ralvaria.SharedSerialDataModels.Security
Imports Ralvaria.Utilities.clsNet
Imports Ralvaria.Utilities
Imports System.Reflection
Imports System.Xml.Serialization
Imports Ralvaria.ScheduleTimer.modScheduling
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports XPressEntry
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Security


Partial Public Module modXpressEntry






#Region "User List"
    ''' <summary>
    ''' lst is late bound, so any control with BeginUpdate, Items and EndUpdate works. The list is
    ''' cleared and refilled on every call. The label is shown only while a filter is active, and an
    ''' empty filter also clears the search box. Load errors go to a message box, and EndUpdate sits
    ''' in Finally so the control redraws even after a failure.
    ''' </summary>
    Public Sub FilterUserListBox(ByRef lst As Object, ByRef lbl As Label, ByRef txtbox As TextBox, Optional ByVal sFilter As String = "")
        lst.BeginUpdate()
        lst.Items.Clear()

        If lbl IsNot Nothing Then
            lbl.Visible = (sFilter <> "")
        End If

        If sFilter = "" Then
            txtbox.Text = ""
        End If

        Try
            Dim sWhere As String = ""

            If sFilter <> "" Then
                ' Doubling single quotes keeps the filter inside the SQL string literal, so
                ' O'Brien becomes O''Brien.
                sFilter = sFilter.Replace("'", "''")
                If g_iConnType = DB_TYPES.SQLITE Then
                    ' SQLite joins strings with ||. The filter matches "Last, First",
                    ' "Last,First", "First Last", either name alone, or the company name. For
                    ' example "Smith, J" finds last_name Smith with first_name John through
                    ' '%Smith, J%'.
                    sWhere = "(last_name || ', ' || first_name) LIKE '%" & sFilter & "%'" &
                    " OR (last_name || ',' || first_name) LIKE '%" & sFilter & "%'" &
                    " OR (first_name || ' ' || last_name) LIKE '%" & sFilter & "%'" &
                    " OR last_name Like '%" & sFilter & "%'" &
                    " OR first_name Like '%" & sFilter & "%'" &
                    " OR companies.name Like '%" & sFilter & "%'"
                Else
                    ' SQL Server joins strings with +. This branch has no "Last,First" variant
                    ' without a space, so "Smith,J" matches here only through the single-column
                    ' tests.
                    If g_iConnType = DB_TYPES.SQLSERVER Then
                        sWhere = "(last_name + ', ' + first_name) LIKE '%" & sFilter & "%'" &
                        " OR (first_name + ' ' + last_name) LIKE '%" & sFilter & "%'" &
                        " OR last_name Like '%" & sFilter & "%'" &
                        " OR first_name Like '%" & sFilter & "%'" &
                        " OR companies.name Like '%" & sFilter & "%'"
                    Else
                        ' Any connection type other than these three leaves sWhere empty, so no
                        ' filter is applied.
                        If g_iConnType = DB_TYPES.OLDLITESPEED Then
                            sWhere = "(last_name + ', ' + first_name) LIKE '%" & sFilter & "%'" &
                           " OR (first_name + ' ' + last_name) LIKE '%" & sFilter & "%'" &
                           " OR last_name Like '%" & sFilter & "%'" &
                           " OR first_name Like '%" & sFilter & "%'" &
                           " OR companies.name Like '%" & sFilter & "%'"
                        End If
                    End If
                End If
            End If

            ' The prefix is added only when there is a condition, so an empty filter lists every
            ' user.
            If sWhere <> "" Then sWhere = " WHERE " & sWhere

            Dim Rows As DataRowCollection = Nothing

            ' The name column is "Last, First" plus " MI" when mi is neither empty nor NULL, so
            ' Doe, Jane with mi "Q" gives "Doe, Jane Q". The LEFT JOIN keeps users without a
            ' company, so the company-name test is needed only for filtering. Any other connection
            ' type leaves Rows as Nothing and the list stays empty.
            If (g_iConnType = DB_TYPES.SQLITE) Then
                Rows = GetDataRowsBySQL("SELECT users.*, " &
                                                "last_name  || ', ' || first_name || CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' || mi END as name" &
                                                " FROM users LEFT JOIN companies on companies.id = users.company_id " & sWhere &
                                                " ORDER BY last_name ASC, first_name ASC",
                                                Nothing,
                                                Nothing,
                                                "",
                                                -1)
            ElseIf (g_iConnType = DB_TYPES.SQLSERVER) Then
                Rows = GetDataRowsBySQL("SELECT users.*, last_name  + ', ' + first_name + CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' + mi END as name" &
                                        " FROM users LEFT JOIN companies on companies.id = users.company_id " & sWhere &
                                        " ORDER BY last_name ASC, first_name ASC", Nothing, Nothing, "", -1)
            ElseIf (g_iConnType = DB_TYPES.OLDLITESPEED) Then
                Rows = GetDataRowsBySQL("SELECT users.*, last_name  + ', ' + first_name + CASE WHEN (mi='' or mi IS NULL) THEN '' WHEN mi != '' THEN ' ' + mi END as name" &
                                        " FROM users LEFT JOIN companies on companies.id = users.company_id " & sWhere &
                                        " ORDER BY last_name ASC, first_name ASC", Nothing, Nothing, "", -1)

            End If


            If Not Rows Is Nothing Then
                If Rows.Count > 0 Then
                    For i = 0 To Rows.Count - 1
                        ' Each entry pairs the trimmed display name with the user id as a string.
                        ' Callers read the selected user through that id.
                        lst.Items.Add(New Ralvaria.Forms.ItemWithID(Rows(i).Item("name").ToString.Trim, Rows(i).Item("id").ToString))
                    Next
                End If
            End If

        Catch ex As Exception
            ' The message box runs on the calling thread, so this routine is meant for UI code.
            MsgBox("There was an error while loading records: " & ex.Message)
        Finally
            lst.EndUpdate()
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' GetOSVersion returns these values. UNKNOWN covers every platform and version combination
    ''' that it does not match.
    ''' </summary>
    Public Enum OS_VERSION
        UNKNOWN = 0
        WINDOWS_3_1 = 1
        WINDOWS_95 = 2
        WINDOWS_98 = 3
        WINDOWS_98_SECOND = 4
        WINDOWS_ME = 5
        WINDOWS_NT_3_51 = 6
        WINDOWS_NT_4 = 7
        WINDOWS_2000 = 8
        WINDOWS_XP = 9
        WINDOWS_2003 = 10
        WINDOWS_VISTA = 11
        WINDOWS_2008 = 12
        WINDOWS_7 = 13
        WINDOWS_CE = 14
        UNIX = 15
    End Enum

    ''' <summary>
    ''' Placeholder tokens are swapped for configured or fixed nouns, and then each word is
    ''' title-cased. With NCPluralUser "employees", "REPLACE_USERS list" becomes "employees list"
    ''' and then "Employees List".
    ''' </summary>
    Public Function CreateName(sName As String) As String
        ' Empty input is returned unchanged.
        If sName.Length = 0 Then
            Return sName
        End If
        ' Plural tokens are replaced before singular ones because "REPLACE_USER" is a prefix of
        ' "REPLACE_USERS". In the reverse order, "REPLACE_USERS" would turn into the singular noun
        ' followed by a stray "S".
        sName = sName.Replace("REPLACE_USERS", g_Settings.NCPluralUser)
        sName = sName.Replace("REPLACE_DOORS", g_Settings.NCPluralDoor)
        sName = sName.Replace("REPLACE_ZONES", g_Settings.NCPluralZone)
        sName = sName.Replace("REPLACE_MUSTERS", "Musters")
        sName = sName.Replace("REPLACE_MUSTER", "Muster")
        sName = sName.Replace("REPLACE_COMPANIES", "Companies")
        sName = sName.Replace("REPLACE_COMPANY", "Company")
        sName = sName.Replace("REPLACE_USER", g_Settings.NCUser)
        sName = sName.Replace("REPLACE_DOOR", g_Settings.NCDoor)
        sName = sName.Replace("REPLACE_ZONE", g_Settings.NCZone)
        Dim sNewName As String = ""
        ' RemoveEmptyEntries collapses runs of spaces and keeps Substring(0, 1) from seeing an
        ' empty word. The rest of each word is lower-cased, so configured nouns such as "ID cards"
        ' come out as "Id Cards".
        Dim sWords() As String = sName.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        For x As Integer = 0 To sWords.Length - 1
            Dim sTmp As String = sWords(x)
            sNewName = sNewName & sTmp.Substring(0, 1).ToUpper & sTmp.Substring(1, sTmp.Length - 1).ToLower & " "
        Next
        ' Trim removes the space added after the last word.
        Return sNewName.Trim
    End Function

    ''' <summary>
    ''' The platform is checked first, then the major and minor version numbers. Per this table,
    ''' Win32NT 5.1 gives WINDOWS_XP, 6.1 gives WINDOWS_2008 and 6.2 gives WINDOWS_7. Any major
    ''' version above 6, such as 10, falls through and returns UNKNOWN.
    ''' </summary>
    Public Function GetOSVersion() As OS_VERSION
        Dim iRC As OS_VERSION = OS_VERSION.UNKNOWN
        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32S
                iRC = OS_VERSION.WINDOWS_3_1
            Case PlatformID.Win32Windows
                Select Case Environment.OSVersion.Version.Minor
                    Case 0
                        iRC = OS_VERSION.WINDOWS_95
                    Case 10
                        ' Minor version 10 on Win32Windows is split into second edition or plain
                        ' 98 by the revision text.
                        Select Case Environment.OSVersion.Version.Revision.ToString
                            Case "2222A"
                                iRC = OS_VERSION.WINDOWS_98_SECOND
                            Case Else
                                iRC = OS_VERSION.WINDOWS_98
                        End Select
                    Case 90
                        iRC = OS_VERSION.WINDOWS_ME
                End Select
            Case PlatformID.Win32NT
                Select Case Environment.OSVersion.Version.Major
                    Case 3
                        iRC = OS_VERSION.WINDOWS_NT_3_51
                    Case 4
                        iRC = OS_VERSION.WINDOWS_NT_4
                    Case 5
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                iRC = OS_VERSION.WINDOWS_2000
                            Case 1
                                iRC = OS_VERSION.WINDOWS_XP
                            Case 2
                                iRC = OS_VERSION.WINDOWS_2003
                        End Select
                    Case 6
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                iRC = OS_VERSION.WINDOWS_VISTA
                            Case 1
                                iRC = OS_VERSION.WINDOWS_2008
                            Case 2
                                iRC = OS_VERSION.WINDOWS_7
                        End Select
                End Select
            Case PlatformID.WinCE
                iRC = OS_VERSION.WINDOWS_CE
            Case PlatformID.Unix
                iRC = OS_VERSION.UNIX
        End Select
        Return iRC
    End Function

    
    ''' <summary>
    ''' The reader and door names are looked up by id through the same connection and transaction. A
    ''' two-line header is placed before the message, and because sMessage is ByRef the caller sees
    ''' the result. Reader "R1", door "Main" and message "Tamper" give "Alert From Reader- R1",
    ''' "Door- Main", "Tamper" on separate lines. The alert is filed with the reader name as its
    ''' source, and its success decides the return value.
    ''' </summary>
    Public Function SaveAlertActivity(ByRef sMessage As String, ByVal iReaderID As Integer, ByVal iDoorID As Integer, ByVal sUnixTimeStamp As String, _
                                   ByVal conn As DbConnection, ByVal trans As DbTransaction, Optional ByRef sErr As String = "") As Boolean
        Dim sReader As String, sDoor As String
        sReader = GetFieldFromID(iReaderID, "readers", "name", "", conn, trans, "id", "", True)
        sDoor = GetFieldFromID(iDoorID, "doors", "name", "", conn, trans, "id", "", True)
        sMessage = "Alert From Reader- " & sReader & vbCrLf & "Door- " & sDoor & vbCrLf & sMessage

        Return AddNewAlert("RFID Alert", sMessage, sReader, ALERT_SOURCE_TYPES.RFID_ALERT, False, -1)

    End Function

    ''' <summary>
    ''' A tray balloon is shown at once, and then the alert is stored. The GPS text is added to the
    ''' balloon only when it is supplied, while the stored message always contains just the reader
    ''' and door.
    ''' </summary>
    Public Function SavePanicAlert(ByVal sReader As String, ByVal sDoor As String, ByVal readerGPS As String, ByVal sUnixTimeStamp As String,
                                   ByVal conn As DbConnection, ByVal trans As DbTransaction, Optional ByRef sErr As String = "") As Boolean
        Dim sMessage = "Panic Alert From Reader- " & sReader & vbCrLf & "Door- " & sDoor & vbCrLf
        Dim sAlertTitle = "Panic Alert"
        Dim sTitle = "A panic alert is received from " & sReader
        If Not String.IsNullOrEmpty(readerGPS) Then sTitle &= vbCrLf & " - GPS Location: " & readerGPS

        Dim n As NotifyIcon = New NotifyIcon()
        n.Icon = SystemIcons.Information
        n.Visible = True
        ' The first argument is the balloon timeout in milliseconds, so 5000 asks for five
        ' seconds.
        n.ShowBalloonTip(5000, sAlertTitle, sTitle, ToolTipIcon.Info)

        Return AddNewAlert("Panic Alert from reader " & sReader, sMessage, "Panic Alert", ALERT_SOURCE_TYPES.PANIC_ALERT, False, -1)

    End Function

    ''' <summary>
    ''' The badge is not checked in the guard below; ValidateData checks it along with the reader
    ''' and door.
    ''' </summary>
    Public Function SaveMessageActivity(ByVal iMessageType As Integer, ByVal sMessage As String, ByVal iBadgeID As Integer, ByVal iReaderID As Integer, ByVal iDoorID As Integer, ByVal sUnixTimeStamp As String, _
                           ByVal conn As DbConnection, ByVal trans As DbTransaction, Optional ByRef sErr As String = "") As Boolean

        Dim bDataValid As Boolean
        Dim sSQL As String = ""


        ' "yyyy-MM-dd HH:mm:ss" has 19 characters, so any shorter timestamp is rejected with no
        ' database access.
        If (iReaderID = -1 Or sUnixTimeStamp.Length < "yyyy-MM-dd HH:mm:ss".Length) Then Return False

        Try

            '1.) Check if all elements are ok
            bDataValid = ValidateData(iBadgeID, iReaderID, iDoorID, -1, -1, conn, trans, sErr)

            If bDataValid = True Then

                ' -- This record is generated by the user, so there isn't a unique record generated for it on the device
                '    So we need to test by looking up all identical records and inspecting the timestamp: Dups from the 
                '    system can be dropped.

                Dim lstParams As New List(Of DbParameter)
                lstParams.Add(NewDbParameter("content", DbType.String, sMessage, -1))
                lstParams.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                ' A duplicate matches on type, content, timestamp and user. Exit Try leaves
                ' bDataValid True from validation, so a resent message is reported as a success
                ' without a second row.
                If DoRecordsExist("SELECT id FROM messages WHERE (message_type = " & iMessageType & ") AND (content = @content) AND (timestamp = @timestamp) AND (user_id=" & iBadgeID & ") LIMIT 1", lstParams, conn, trans, "") Then
                    sErr = "Duplicate entry....drop it, but return success"
                    Exit Try

                End If

                ' The quoted UTC literal is used for both created_at and updated_at, so both get
                ' the same value.
                Dim sNow As String = "'" & Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss") & "'"

                Dim Params As New List(Of DbParameter)
                Params.Add(NewDbParameter("content", DbType.String, sMessage, -1))
                Params.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                ' Content and timestamp are bound as parameters, while the numeric ids are written
                ' into the SQL text.
                sSQL = "INSERT INTO messages (message_type, content,user_id,reader_id,door_id,server_generated,timestamp,created_at,updated_at) VALUES (" _
                       & iMessageType & ",@content," & iBadgeID & "," & iReaderID & "," & iDoorID & ",0,@timestamp," & sNow & "," & sNow & ");"

                ' A row count above zero counts as saved. sErr is passed to ExecuteNonQuery and
                ' then replaced by the SQL text on both paths.
                If ExecuteNonQuery(sSQL, Params, sErr, conn, trans) > 0 Then
                    sErr = "Message Saved : " & sSQL
                    bDataValid = True
                Else
                    sErr = "SQL did not save message : " & sSQL
                    bDataValid = False
                End If

            End If

        Catch ex As Exception
            bDataValid = False
            sErr = "Save Message : " & ex.Message & " : " & sSQL
        End Try

        Return bDataValid
    End Function

    ''' <summary>
    ''' All three ids must be set. Only the reader and door are checked with ValidateData, because
    ''' the badge argument is passed as -1.
    ''' </summary>
    Public Function SaveLogoutActivity(ByVal iUserID As Integer, ByVal iReaderID As Integer, ByVal iDoorID As Integer, ByVal sUnixTimeStamp As String, _
                           ByVal conn As DbConnection, ByVal trans As DbTransaction, Optional ByRef sErr As String = "") As Boolean

        Dim bDataValid As Boolean = False
        Dim sSQL As String = ""


        If (iUserID = -1 Or iReaderID = -1 Or iDoorID = -1 Or sUnixTimeStamp.Length < "yyyy-MM-dd HH:mm:ss".Length) Then
            Return False
        End If

        Try

            '1.) Check if all elements are ok
            bDataValid = ValidateData(-1, iReaderID, iDoorID, -1, -1, conn, trans, sErr)

            If bDataValid = True Then

                ' -- Duplicate entries are sent all the time, so we need to see it
                '   this scan has already been performed
                Dim lstParams As New List(Of DbParameter)
                lstParams.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                ' An existing row whose logged_out_at already equals this timestamp for the user
                ' marks the request as a repeat, and it returns True.
                If DoRecordsExist("SELECT id FROM reader_activities WHERE (logged_out_at = @timestamp) AND (user_id=" & iUserID & ") LIMIT 1", lstParams, conn, trans, "") Then
                    sErr = "Duplicate entry....drop it, but return success"
                    Exit Try

                End If

                Dim sNow As String = "'" & Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss") & "'"
                Dim Params As New List(Of DbParameter)
                Params.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                ' Every open session of this user at this reader is closed, whatever the door,
                ' because the filter has no door_id. The door id is only validated. When the user
                ' has no open session, zero rows change and the function returns False.
                sSQL = "UPDATE reader_activities SET logged_out_at=@timestamp,updated_at=" & sNow & "WHERE (user_id=" & iUserID & ") AND (reader_id=" & iReaderID & ") And (logged_out_at IS NULL)"

                If ExecuteNonQuery(sSQL, Params, "", conn, trans) > 0 Then
                    sErr = "Record Updated : " & sSQL
                    bDataValid = True
                Else
                    sErr = "SQL did not update entry : " & sSQL
                    bDataValid = False
                End If

            End If

        Catch ex As Exception
            bDataValid = False
            sErr = "Save Entry Activity : " & ex.Message & " : " & sSQL
        End Try

        Return bDataValid
    End Function

    ''' <summary>
    ''' Unlike the other Save functions this one does not call ValidateData, and the zone id is not
    ''' checked against -1. bDataValid starts True, so the branch below is always taken.
    ''' </summary>
    Public Function SaveItemActivity(ByVal iItemID As Integer, ByVal iZoneID As Integer, ByVal iUserID As Integer, ByVal sUnixTimeStamp As String, _
                                     ByVal iQuantity As Integer, ByVal dblWeight As Double, ByVal sNotes As String, ByVal iOperatorID As Integer, ByVal iItemActivityTypeID As Integer, ByVal bLongTerm As Boolean, _
                                     ByVal conn As DbConnection, ByVal trans As DbTransaction, Optional ByRef sErr As String = "") As Boolean


        Dim bDataValid As Boolean = True
        Dim sSQL As String = ""

        If (iItemID = -1 Or iUserID = -1 Or iOperatorID = -1 Or sUnixTimeStamp.Length < "yyyy-MM-dd HH:mm:ss".Length) Then Return False

        Try

            If bDataValid Then

                ' -- Duplicate entries are sent all the time, so we need to see it
                '   this scan has already been performed
                Dim lstParams As New List(Of DbParameter)
                lstParams.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                ' A duplicate matches on item and timestamp only. A second scan of the same item
                ' with the same timestamp by a different user is therefore dropped as a repeat.
                If DoRecordsExist("SELECT id FROM item_activities WHERE (timestamp = @timestamp) AND (item_id=" & iItemID & ") LIMIT 1", lstParams, conn, trans, "") Then
                    sErr = "Duplicate entry....drop it, but return success"
                    Exit Try

                End If

                Dim sNow As String = "'" & Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss") & "'"
                Dim Params As New List(Of DbParameter)
                ' Null notes are stored as an empty string.
                Params.Add(NewDbParameter("notes", DbType.String, If(sNotes, ""), -1))
                Params.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                Params.Add(NewDbParameter("weight", DbType.Double, dblWeight, -1))
                sSQL = "INSERT INTO item_activities (item_id,zone_id,user_id,timestamp,quantity,weight,notes,operator_id,item_activity_type_id,created_at,updated_at) " & _
                       "VALUES (" & iItemID & "," & iZoneID & "," & iUserID & ",@timestamp," & iQuantity & ",@weight,@notes," & iOperatorID & "," & iItemActivityTypeID & "," & sNow & "," & sNow & ");"

                If ExecuteNonQuery(sSQL, Params, sErr, conn, trans) > 0 Then
                    bDataValid = True
                    sErr = "Record Inserted : " & sSQL
                Else
                    ' The message set by ExecuteNonQuery is kept in front of the SQL text, so the
                    ' database error survives into the caller's log.
                    sErr = "SQL did not insert entry : " & sErr & vbCrLf & sSQL
                    bDataValid = False
                End If
            End If

        Catch ex As Exception
            bDataValid = False
            sErr = "Save Entry Activity : " & ex.Message & " : " & sSQL
        End Try

        Return bDataValid
    End Function

    ''' <summary>
    ''' Logs a user in at a reader. If an open session for the same reader, user and door already
    ''' exists, it is only refreshed. Otherwise other open sessions at the reader are closed and a
    ''' new row is inserted.
    ''' </summary>
    Public Function SaveLoginActivity(ByVal iUserID As Integer, ByVal iReaderID As Integer, ByVal iDoorID As Integer, ByVal sUnixTimeStamp As String, _
                           ByVal conn As DbConnection, ByVal trans As DbTransaction, Optional ByRef sErr As String = "") As Boolean

        Dim bDataValid As Boolean
        Dim sSQL As String = ""


        If (iUserID = -1 Or iReaderID = -1 Or iDoorID = -1 Or sUnixTimeStamp.Length < "yyyy-MM-dd HH:mm:ss".Length) Then Return False

        Try

            '1.) Check if all elements are ok
            bDataValid = ValidateData(-1, iReaderID, iDoorID, -1, -1, conn, trans, sErr)

            If bDataValid = True Then

                ' -- Duplicate entries are sent all the time, so we need to see it
                '   this scan has already been performed
                Dim lstParams As New List(Of DbParameter)
                lstParams.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                If DoRecordsExist("SELECT id FROM reader_activities WHERE (logged_in_at = @timestamp) AND (user_id=" & iUserID & ") LIMIT 1", lstParams, conn, trans, "") Then
                    sErr = "Duplicate entry....drop it, but return success"
                    Exit Try

                End If

                'do an existence check to check if user is already logged off at door and then perform update instead
                If DoRecordsExist("SELECT id FROM reader_activities WHERE (reader_id = " & iReaderID & ") AND (user_id=" & iUserID & ") AND (door_id=" & iDoorID & ") AND logged_out_at IS NULL LIMIT 1", Nothing, conn, trans, "") Then
                    ' An open session for the same reader, user and door already exists, so only
                    ' updated_at is refreshed, using the database's NOW() rather than sNow. The
                    ' row count is not checked, and bDataValid stays True from validation.
                    sSQL = "UPDATE reader_activities SET updated_at = NOW() WHERE (reader_id = " & iReaderID & ") AND (user_id=" & iUserID & ") AND (door_id=" & iDoorID & ") AND logged_out_at IS NULL"

                    ExecuteNonQuery(sSQL, "", conn, trans, 0)

                    sErr = "Reader Check In Successful : " & sSQL

                Else
                    ' Every still-open session at this reader, for any user, is closed first and
                    ' its processed flags are reset to 0. This must come before the insert, or the
                    ' new open row would be closed as well. Any failure here is swallowed so the
                    ' insert still runs.
                    Try
                        'Issue 8483 Potential issue of hang/timeout on reader if 2 consecutive ESP commands are received too close to each other
                        Dim sql = "UPDATE reader_activities SET logged_out_at = NOW(), login_processed=0, logout_processed=0 WHERE logged_out_at IS NULL AND reader_id = " & iReaderID
                        ExecuteNonQuery(sql, "", conn, trans, 0)
                    Catch ex As Exception
                    End Try

                    Dim sNow As String = "'" & Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss") & "'"
                    Dim Params As New List(Of DbParameter)
                    Params.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                    ' logged_out_at is not set here. SaveLogoutActivity later fills it by matching
                    ' rows where it is NULL.
                    sSQL = "INSERT INTO reader_activities (user_id,reader_id,door_id,logged_in_at,created_at,updated_at) VALUES (" & iUserID & "," & iReaderID & "," & iDoorID & ",@timestamp," & sNow & "," & sNow & ");"

                    If ExecuteNonQuery(sSQL, Params, "", conn, trans) > 0 Then
                        bDataValid = True
                        sErr = "Record Inserted : " & sSQL
                    Else
                        sErr = "SQL did not insert entry : " & sSQL
                        bDataValid = False
                    End If
                End If

            End If

        Catch ex As Exception
            bDataValid = False
            sErr = "Save Entry Activity : " & ex.Message & " : " & sSQL
        End Try

        Return bDataValid
    End Function

    ''' <summary>
    ''' Records a failed login as a reader_activities row with success 0 and the scanned badge
    ''' number as a parameter. Unlike SaveLoginActivity, it leaves other sessions at the reader
    ''' untouched.
    ''' </summary>
    Public Function SaveInvalidLoginActivity(ByVal sBadgeNo As String, ByVal iUserID As Integer, ByVal iReaderID As Integer, ByVal iDoorID As Integer, ByVal sUnixTimeStamp As String, _
                           ByVal conn As DbConnection, ByVal trans As DbTransaction, Optional ByRef sErr As String = "") As Boolean

        Dim bDataValid As Boolean
        Dim sSQL As String = ""


        If (iUserID = -1 Or iReaderID = -1 Or iDoorID = -1 Or sUnixTimeStamp.Length < "yyyy-MM-dd HH:mm:ss".Length) Then
            Return False
        End If

        Try

            '1.) Check if all elements are ok
            bDataValid = ValidateData(-1, iReaderID, iDoorID, -1, -1, conn, trans, sErr)

            If bDataValid = True Then

                ' -- Duplicate entries are sent all the time, so we need to see it
                '   this scan has already been performed
                Dim lstParams As New List(Of DbParameter)
                lstParams.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                ' This is the same check as for a successful login, so a failed and a successful
                ' login for one user with the same timestamp collide, and whichever comes second
                ' is dropped.
                If DoRecordsExist("SELECT id FROM reader_activities WHERE (logged_in_at = @timestamp) AND (user_id=" & iUserID & ") LIMIT 1", lstParams, conn, trans, "") Then
                    sErr = "Duplicate entry....drop it, but return success"
                    Exit Try

                End If

                Dim sNow As String = "'" & Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss") & "'"
                Dim Params As New List(Of DbParameter)
                Params.Add(NewDbParameter("badge_no", DbType.String, sBadgeNo, -1))
                Params.Add(NewDbParameter("timestamp", DbType.String, sUnixTimeStamp, -1))
                sSQL = "INSERT INTO reader_activities (user_id,badge_no,reader_id,door_id,success,logged_in_at,created_at,updated_at) VALUES (" & iUserID & ",@badge_no," & iReaderID & "," & iDoorID & ",0,@timestamp," & sNow & "," & sNow & ");"

                If ExecuteNonQuery(sSQL, Params, "", conn, trans) > 0 Then
                    bDataValid = True
                    sErr = "Record Inserted : " & sSQL
                Else
                    sErr = "SQL did not insert entry : " & sSQL
                    bDataValid = False
                End If

            End If

        Catch ex As Exception
            bDataValid = False
            sErr = "Save Entry Activity : " & ex.Message & " : " & sSQL
        End Try

        Return bDataValid
    End Function

    ''' <summary>
    ''' Reports whether a query string carries data beyond routing keys. The listed keys are
    ''' ignored, and the first other key with a non-empty value returns False. Pieces that do not
    ''' split into exactly two parts, such as "flag" or "a=b=c", are skipped. So
    ''' "reader_id=5&amp;users=" returns True, "reader_id=5&amp;doors=3" returns False, and an empty
    ''' string returns True.
    ''' </summary>
    Public Function IsDBRequestEmpty(ByVal sURLFile As String) As Boolean
        Dim sParams() As String = sURLFile.Split("&")
        For Each sParam In sParams
            Dim sValues() As String = sParam.Split("=")
            If sValues.Length = 2 Then
                Select Case sValues(0)
                    Case "reader_id", "r", "users_offset", "credential", "reader_guid", "version"
                    Case Else
                        If Not String.IsNullOrEmpty(sValues(1)) Then Return False
                End Select

            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds a SELECT-list fragment that returns the newest value of the column, aliased to the
    ''' table name by default. "users" gives "(SELECT updated_at FROM users ORDER BY updated_at DESC
    ''' LIMIT 1) as users,". The trailing comma means the caller must follow it with another column
    ''' or remove it.
    ''' </summary>
    Private Function GetLastUpdatedCondensedSQL(ByVal sTable As String, Optional ByVal sColumn As String = "updated_at", Optional ByVal sAlias As String = "") As String
        If String.IsNullOrEmpty(sAlias) Then
            sAlias = sTable
        End If
        Return "(SELECT " & sColumn & " FROM " & sTable & " ORDER BY " & sColumn & " DESC LIMIT 1) as " & sAlias & ","
    End Function



End Module
