' Links each user's granted badge activities into pairs, and saves form field responses, reader
' messages and activity attachments. It also loads tables into DataTables, counts zone occupancy
' in memory, and writes image and fingerprint data for users. Pairing always stores the link on
' the earlier activity of a pair, in paired_activity_id, pointing at the later one. Most database
' methods take an optional DbConnection and DbTransaction, so several writes can share one
' transaction; when none is given they open their own connection on g_sConn and close it in
' Finally. Failures come back as a False result with text in the ByRef sErr, or go to the
' application log or a MsgBox.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Math
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Windows.Forms
Imports BCrypt.Net
Imports Certes
Imports Humanizer
Imports MailBee.Mime
Imports Newtonsoft.Json
Imports QRCoder
Imports Ralvaria.Utilities
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities.modGeneral
Imports XPressEntryServicesHost.cModels
Imports XPressReports.HTTPMethods

Partial Public Module modXpressEntry

#Region "Activity Pairing"


    ''' <summary>
    ''' Returns True without any work when the pairing setting is off. Returns False when a sanity
    ''' check fails, when no neighbouring activity is found, when the outside-zone update reports a
    ''' negative count, when a later activity already holds the neighbour, or when setting this
    ''' activity's link fails. An empty or failing neighbour lookup takes the same Done exit with
    ''' False.
    ''' </summary>
    Public Function ProcessBadgeActivityPairing(ByVal iBadgeActivityID As Integer, ByVal iUserID As Integer, ByVal iZoneEndID As Integer, ByVal bAccessGranted As Boolean, Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As Boolean
        Dim sCmd As String = ""
        Dim bReturn As Boolean = False
        If g_Settings.ProcessBadgeActivityPairing = False Then Return True 'backward compatibility    
        ' Denied activities and unset ids (-1, or an activity id of zero or less) are never
        ' paired; sErr then lists all four inputs.
        If bAccessGranted = False OrElse iUserID = -1 OrElse iZoneEndID = -1 OrElse iBadgeActivityID <= 0 Then
            sErr = "Pairing Failed Sanity Check- " & vbCrLf &
                "Badge Activity ID- " & iBadgeActivityID & vbCrLf &
                "User ID- " & iUserID & vbCrLf &
                "Zone ID- " & iZoneEndID & vbCrLf &
                "Access Granted- " & bAccessGranted.ToString
            GoTo Done
        End If


        bReturn = True
        Dim sSQL As String = ""
        ' Candidate neighbours are this user's other granted, non-deleted activities whose zone
        ' end differs from this one. The self join adds the timestamp of each candidate's current
        ' partner as paired_timestamp.
        sSQL = "SELECT *, paired_act.timestamp as paired_timestamp FROM badge_activities ba " &
                " LEFT JOIN badge_activities paired_act ON paired_act.id = ba.paired_activity_id " &
                " WHERE " &
                " ba.entry_granted <> 0 " &
                " AND " &
                " ba.deleted_at IS NULL " &
                " AND" &
                " ba.user_id = " & iUserID &
                " AND" &
                " ba.zone_end_id <> " & iZoneEndID &
                " AND" &
                " ba.id <> " & iBadgeActivityID

        'Get the timestamp of the badge activity we are processing
        Dim dtTimeStamp As Date = GetFieldFromDB("badge_activities", "id = " & iBadgeActivityID.ToString, g_sConn, "timestamp", "", conn, trans)
        ' The timestamp becomes a quoted literal for the string-built comparisons below; FFFFFFF
        ' keeps up to seven fractional digits and drops trailing zeros.
        Dim sTimeStamp As String = Format(dtTimeStamp, "yyyy-MM-dd HH:mm:ss.FFFFFFF")
        ' sInSQL picks the nearest earlier candidate and sOutSQL the nearest later one; both rely
        ' on LIMIT 1 syntax.
        Dim sInSQL As String = " AND ba.timestamp < '" & sTimeStamp & "' ORDER by ba.timestamp DESC LIMIT 1"
        Dim sOutSQL As String = " AND ba.timestamp > '" & sTimeStamp & "' ORDER by ba.timestamp ASC LIMIT 1"
        ' A nonzero zone_outside means this activity ends outside, so it is the later half of a
        ' pair and the earlier entry must point at it. Otherwise it is an entry and must point at
        ' the next activity.
        Dim iZoneIsOutside As Integer = ExecuteScalarQuery("SELECT zone_outside from zones where id=" & iZoneEndID, "", conn, trans, sErr)
        If iZoneIsOutside Then
            sCmd = sSQL & sInSQL 'get one prior
            Dim dr As DataRowCollection = GetDataRowsBySQL(sCmd, conn, trans, sErr, -1)
            If dr Is Nothing OrElse dr.Count = 0 Then
                bReturn = False
                GoTo Done
            End If
            Dim retpID As Integer = -1
            ' Example: entry 10 at 08:00 is unpaired and exit 11 at 12:00 ends outside. The prior
            ' row is 10, so 10 gets paired_activity_id = 11.
            Dim iActToCheck As Integer = NullToInteger(dr(0).Item("paired_activity_id"), -1)
            If iActToCheck <> -1 Then
                Dim paired_timestamp As Object = dr(0).Item("paired_timestamp")
                ' If the prior entry is already linked to something earlier than this exit, or to
                ' a row with no timestamp, it is left alone. If it is linked to something at or
                ' after this exit, it is re-linked to this closer exit.
                If paired_timestamp Is Nothing OrElse paired_timestamp Is DBNull.Value OrElse CDate(paired_timestamp) < dtTimeStamp Then
                    retpID = -1
                Else
                    retpID = dr(0).Item("id")
                End If
            Else
                retpID = dr(0).Item("id")
            End If
            If retpID <> -1 Then
                sCmd = "UPDATE badge_activities set updated_at=NOW(),paired_activity_id=" & iBadgeActivityID & " WHERE id = " & retpID
                ' Only a negative count counts as failure; zero updated rows still returns True.
                If ExecuteNonQuery(sCmd, sErr, conn, trans, 0) < 0 Then
                    bReturn = False
                End If
            End If
        Else
            sCmd = sSQL & sOutSQL 'get next
            Dim dr As DataRowCollection = GetDataRowsBySQL(sCmd, conn, trans, sErr, -1)
            If dr Is Nothing OrElse dr.Count = 0 Then
                bReturn = False
                GoTo Done
            End If
            Dim iPairedActivityIDFromDB As Integer = -1
            ' When no later activity has a positive id, nothing is written and the function
            ' returns True.
            iPairedActivityIDFromDB = NullToInteger(dr(0).Item("id"), -1)
            If iPairedActivityIDFromDB > 0 Then
                Dim retpID As Integer = -1
                ' Looks for an earlier activity that already claims the same later activity. That
                ' older link is dropped so the later activity can belong to this newer entry.
                sCmd = "SELECT ID from badge_activities " &
                        " WHERE deleted_at IS NULL AND entry_granted <> 0 AND paired_activity_id = " & iPairedActivityIDFromDB & " AND timestamp < '" & sTimeStamp & "' LIMIT 1"

                Dim retiID As Integer = ExecuteScalarQuery(sCmd, "", conn, trans, "")
                If retiID > 0 Then
                    sCmd = "UPDATE badge_activities set paired_activity_id=NULL " &
                        " WHERE id = " & retiID
                    retpID = ExecuteNonQuery(sCmd, sErr, conn, trans, 0)
                End If

                ' If an activity later than this one already claims the neighbour, the neighbour
                ' belongs to it and this activity stays unpaired. Any unlinking just done is not
                ' undone here.
                sCmd = "SELECT ID from badge_activities " &
                        " WHERE deleted_at IS NULL AND entry_granted <> 0 " &
                        " AND paired_activity_id = " & iPairedActivityIDFromDB & " AND timestamp > '" & sTimeStamp & "' LIMIT 1"
                Dim iVal As Integer = ExecuteScalarQuery(sCmd, "", conn, trans, "")
                If iVal > 0 Then
                    bReturn = False
                    GoTo Done
                End If
                ' Sets the link on this activity, the earlier half, pointing at the later
                ' neighbour.
                sCmd = "UPDATE badge_activities set paired_activity_id=" & iPairedActivityIDFromDB & " WHERE id = " & iBadgeActivityID
                retpID = ExecuteNonQuery(sCmd, sErr, conn, trans, 0)
                If retpID < 0 Then
                    bReturn = False
                End If

                'unpair anything before this activity 
                sCmd = "UPDATE badge_activities set" &
                    " updated_at=NOW()," &
                    " paired_activity_id=NULL " &
                    " WHERE " &
                    "timestamp <  " & "'" & sTimeStamp & "'" &
                    " AND badge_activities.entry_granted <> 0 " &
                    " AND " &
                    " badge_activities.deleted_at IS NULL " &
                    " AND" &
                    " badge_activities.user_id = " & iUserID &
                    "  AND " &
                    "paired_activity_id IS NOT NULL and '" & sTimeStamp & "' < (select timestamp from badge_activities bap where bap.id = badge_activities.paired_activity_id) "
                retpID = ExecuteNonQuery(sCmd, sErr, conn, trans, 0)
            End If
        End If
Done:
        Return bReturn
    End Function

#End Region

#Region "Save Form Response"
    ''' <summary>
    ''' Save the response of the field in the form_field_responses table, even if the is invalid, we save the response too
    ''' </summary>
    ''' <param name="iUserID"></param>
    ''' <param name="iReaderID"></param>
    ''' <param name="iActivityFormFieldID"></param>
    ''' <param name="iBadgeActivityID"></param>
    ''' <param name="sValue"></param>
    ''' <param name="bAccessGranted"></param>
    ''' <param name="sErr"></param>
    ''' <param name="conn"></param>
    ''' <param name="trans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveActivityFormFieldResponse(ByVal iUserID As Integer, ByVal iReaderID As Integer, ByVal iActivityFormFieldID As Integer, ByVal iBadgeActivityID As Integer,
                                                  ByVal sValue As String, ByVal bAccessGranted As Boolean, ByVal sUnixTimeStamp As String, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        ' Inserts the response row, then stamps users.last_form_field_response with the reader's
        ' unix timestamp. Both statements run on the same connection and transaction. The result
        ' is taken from the second statement, so it reflects the users update. sErr is appended
        ' to, not replaced.
        Dim sSql As String = ""
        'updating the last_form_field_response with unix tiemstamp in user table, this is to sync the record
        Dim sSQLupd As String = ""
        Dim bNewConn As Boolean = False
        Try
            ' One UTC time serves as created_at and updated_at here and as the user's updated_at
            ' below.
            Dim dt As Date = UtcNowForDBInsert()
            Dim lsParams As New System.Collections.Generic.List(Of DbParameter)
            lsParams.Add(NewDbParameter("@user_id", DbType.Int32, iUserID, -1))
            lsParams.Add(NewDbParameter("@reader_id", DbType.Int32, iReaderID, -1))
            lsParams.Add(NewDbParameter("@activity_form_field_id", DbType.Int32, iActivityFormFieldID, -1))
            lsParams.Add(NewDbParameter("@badge_activity_id", DbType.Int32, iBadgeActivityID, -1))
            lsParams.Add(NewDbParameter("@value", DbType.String, sValue, -1))
            lsParams.Add(NewDbParameter("@was_valid", DbType.Boolean, bAccessGranted, -1))
            lsParams.Add(NewDbParameter("@created_at", DbType.DateTime, dt, -1))
            lsParams.Add(NewDbParameter("@updated_at", DbType.DateTime, dt, -1))

            sSql = "INSERT INTO form_field_responses (user_id,reader_id, activity_form_field_id, badge_activity_id, value, was_valid, created_at,updated_at) VALUES (@user_id, @reader_id, @activity_form_field_id, @badge_activity_id, @value, @was_valid, @created_at,@updated_at)"

            ' A connection is opened only when the caller gave none, and bNewConn makes sure
            ' Finally closes only that one.
            If conn Is Nothing Then
                bNewConn = True
                conn = NewDBConnection(g_sConn, CType(-1, DB_TYPES))
                conn.Open()
            End If

            If ExecuteNonQuery(sSql, lsParams, sErr, conn, trans) > 0 Then
                sErr &= vbCrLf & "Record Inserted : " & sSql
                SaveActivityFormFieldResponse = True
            Else
                sErr &= vbCrLf & "SQL did not insert entry : " & sSql
                SaveActivityFormFieldResponse = False
            End If
            'Now update the last form field response of the user
            Dim lsParamsNew As New System.Collections.Generic.List(Of DbParameter)

            lsParamsNew.Add(NewDbParameter("@last_form_field_response", DbType.String, sUnixTimeStamp, -1))
            lsParamsNew.Add(NewDbParameter("@user_id", DbType.Int32, iUserID, -1))
            lsParamsNew.Add(NewDbParameter("@updated_at", DbType.DateTime, dt, -1))
            sSQLupd = "UPDATE USERS set last_form_field_response = @last_form_field_response, updated_at = @updated_at where id = @user_id"
            If ExecuteNonQuery(sSQLupd, lsParamsNew, sErr, conn, trans) > 0 Then
                sErr &= vbCrLf & "Record Inserted : " & sSql
                SaveActivityFormFieldResponse = True
            Else
                sErr &= vbCrLf & "SQL did not insert entry : " & sSql
                SaveActivityFormFieldResponse = False
            End If

        Catch ex As Exception
            SaveActivityFormFieldResponse = False
            sErr &= vbCrLf & "SaveActivityFormFieldResponse Activity : " & ex.Message & " : " & sSql
        Finally
            If bNewConn AndAlso conn IsNot Nothing Then
                conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try

    End Function

#End Region

#Region "ActivityAttachments"
    ''' <summary>
    ''' Reads attachment_1, attachment_2 and so on from the message's URL-style parameters and stops
    ''' at the first number that is missing or empty. With attachment_1 and attachment_3 but no
    ''' attachment_2, only the first is stored.
    ''' </summary>
    Public Sub AddActivityAttachments(ByVal iActivityID As Integer, ByVal iActivityType As Integer, ByVal sMessage As String, ByVal conn As DbConnection, ByVal trans As DbTransaction)
        Dim iCounter = 0
        Dim SQLColumns As List(Of String)
        Dim SQLParams As List(Of Object)
        Dim attachments As New List(Of String)
        Dim tmp As String
        Do 'first lets pick up all the possible attachments
            iCounter += 1
            tmp = ParseURL(sMessage, "attachment_" & iCounter)
            If String.IsNullOrEmpty(tmp) Then
                iCounter -= 1
                Exit Do
            End If
            attachments.Add(tmp)
        Loop
        ' Each base64 value is decoded into the image column. A decode or insert failure is logged
        ' and the loop goes on to the next attachment.
        For Each attachment In attachments 'now insert each one
            Try
                SQLColumns = New List(Of String)
                SQLParams = New List(Of Object)
                SQLColumns.Add("image")
                SQLParams.Add(Convert.FromBase64String(attachment))
                SQLColumns.Add("activity_id")
                SQLParams.Add(iActivityID)
                SQLColumns.Add("activity_type")
                SQLParams.Add(iActivityType)
                SQLColumns.Add("created_at")
                ' created_at and updated_at each make their own UtcNowForDBInsert call, so they
                ' can differ slightly.
                SQLParams.Add(UtcNowForDBInsert)
                SQLColumns.Add("updated_at")
                SQLParams.Add(UtcNowForDBInsert)
                Dim sErr As String = ""
                If InsertRecord(SQLColumns, SQLParams, "activity_attachments", g_sConn, 0, conn, trans, sErr, False, -1) = False Then
                    AddToAppSpecificDatabaseLog("Error Inserting Attachment: " & sErr, Logging.LOG_TYPE.LOG_ERROR, Logging.LOG_SOURCE.XPE)
                Else
                    AddToAppSpecificDatabaseLog("Attachment added to activity of type: " & iActivityType & " with id:" & iActivityID, Logging.LOG_TYPE.LOG_INFORMATIONAL, Logging.LOG_SOURCE.XPE)
                End If

            Catch ex As Exception
                AddToAppSpecificDatabaseLog("Error Inserting Attachment: " & GetExceptionText(ex, 25), Logging.LOG_TYPE.LOG_ERROR, Logging.LOG_SOURCE.XPE)
            End Try
        Next

    End Sub
#End Region

#Region "AppUtility"

    ''' <summary>
    ''' Copies exactly the first five values of oFields into the first five cells. Fewer fields or
    ''' columns raise an exception, which is shown in a MsgBox and returns False. With
    ''' bInsertAtIndex0 set, the newest row goes to the top of the grid.
    ''' </summary>
    Public Function AddSingleRecordToMusterGrid(ByRef dgv As DataGridView, ByVal oFields() As Object, Optional ByVal bInsertAtIndex0 As Boolean = False) As Boolean
        Try
            Dim drv As New DataGridViewRow
            drv.CreateCells(dgv)
            drv.Cells(0).Value = oFields(0)
            drv.Cells(1).Value = oFields(1)
            drv.Cells(2).Value = oFields(2)
            drv.Cells(3).Value = oFields(3)
            drv.Cells(4).Value = oFields(4)


            If bInsertAtIndex0 Then
                dgv.Rows.Insert(0, drv)
            Else
                dgv.Rows.Add(drv)
            End If
            drv = Nothing
            Return True
        Catch e As Exception
            MsgBox("Failed to retrieve activity history from database: " & e.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Encodes as ASCII, so characters outside ASCII become '?'. An empty string with the default
    ''' lBytes leaves ByteArray unchanged. Otherwise the array is replaced by GetBytes, so its
    ''' length is the string's length and lBytes only decides the early exit.
    ''' </summary>
    Public Sub StringToByteArray(ByVal StringIn As String, ByRef ByteArray() As Byte, Optional ByVal lBytes As Integer = -1)
        Dim enc As New System.Text.ASCIIEncoding()
        If lBytes = -1 Then lBytes = Len(StringIn)
        If lBytes < 1 Then Exit Sub
        ReDim ByteArray(lBytes - 1)
        ByteArray = enc.GetBytes(StringIn)
    End Sub

    ''' <summary>
    ''' Each byte gives two hex digits, so {10, 255} gives "0aff", or "0AFF" with bUpperCase.
    ''' </summary>
    Public Function BytesToHex(ByVal arr As Byte(), Optional ByVal bUpperCase As Boolean = False) As String
        Dim builder As StringBuilder = New StringBuilder
        For Each item In arr
            builder.AppendFormat("{0:X2}", item)
        Next
        If bUpperCase Then
            Return builder.ToString.ToUpper
        Else
            Return builder.ToString.ToLower
        End If
    End Function

#End Region

#Region "Handheld message functions"
    ''' <summary>
    ''' This function saves the message that was sent out to a client by XPE
    ''' </summary>
    ''' <param name="iMessageType">The Message Type As Integer From the XPE_CONTROL_MESSAGES enum</param>
    ''' <param name="sMessage">The message</param>
    ''' <param name="iUserID">The User ID associated with the command (-1 if N/A)</param>
    ''' <param name="iReaderID">Reader associated with the command (-1 if N/A)</param>
    ''' <param name="iDoorID">Zone ID associated with the command(-1 if N/A)</param>
    ''' <param name="sUnixTimeStamp">Timestamp of the message on the reader (if known)</param>
    ''' <param name="iServerGenerated">Indicates if the message was generated by the reader or XpressEntry</param>
    ''' <param name="sErr">Any error that ocurred in all processing</param>
    ''' <returns>True is message was saved ok</returns>
    ''' <remarks></remarks>
    Public Function SaveMessage(ByVal iMessageType As modXPEControlMessages.XPE_CONTROL_MESSAGES,
            ByVal sMessage As String,
            ByVal iUserID As Integer,
            ByVal iReaderID As Integer,
            ByVal iDoorID As Integer,
            ByVal sUnixTimeStamp As String,
            ByVal iServerGenerated As Integer,
            Optional ByRef sErr As String = "",
            Optional conn As DbConnection = Nothing,
            Optional trans As DbTransaction = Nothing) As Boolean
        ' acknowledged always starts as False, and server_generated is True only for a positive
        ' iServerGenerated. timestamp is the UTC insert time, while created_at and updated_at come
        ' from the database's NOW(). Unlike SaveActivityFormFieldResponse, sErr is overwritten,
        ' not appended to.
        Dim sSQL As String = ""
        Try
            Dim lsParams As New System.Collections.Generic.List(Of DbParameter)
            lsParams.Add(NewDbParameter("message_type", DbType.Int32, iMessageType, -1))
            lsParams.Add(NewDbParameter("content", DbType.String, sMessage, -1))
            lsParams.Add(NewDbParameter("user_id", DbType.Int32, iUserID, -1))
            lsParams.Add(NewDbParameter("reader_id", DbType.Int32, iReaderID, -1))
            lsParams.Add(NewDbParameter("door_id", DbType.Int32, iDoorID, -1))
            lsParams.Add(NewDbParameter("acknowledged", DbType.Boolean, False, -1))
            lsParams.Add(NewDbParameter("server_generated", DbType.Boolean, iServerGenerated > 0, -1))
            lsParams.Add(NewDbParameter("timestamp", DbType.DateTime, UtcNowForDBInsert, -1))
            sSQL = "INSERT INTO messages (message_type,  content, user_id, reader_id, door_id, acknowledged, server_generated, timestamp,created_at,updated_at) " & _
                       "VALUES (@message_type, @content,@user_id,@reader_id,@door_id,@acknowledged,@server_generated,@timestamp,NOW(),NOW());"
            If ExecuteNonQuery(sSQL, lsParams, sErr, conn, trans) > 0 Then
                sErr = "Message Saved : " & sSQL
                Return True
            Else
                sErr = "SQL did not save message : " & sSQL
                Return False
            End If

        Catch ex As Exception
            SaveMessage = False
            sErr = "Save Message : " & ex.Message & " : " & sSQL
        End Try
    End Function


#End Region

#Region "Database Functions"

    ''' <summary>
    ''' The DataTable passed in is disposed and replaced, so callers must use the new instance
    ''' returned through dt. Exceptions are swallowed and only the False result shows them.
    ''' </summary>
    Public Function DBTableToDataTable(ByVal sTable As String, ByRef dt As System.Data.DataTable, Optional ByVal sWhere As String = "") As Boolean
        Dim conn As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing
        Dim dr As DbDataReader = Nothing
        Dim sCmd As String = ""
        Dim bRet As Boolean = False

        'clear the datatable before re-populating it
        If (dt IsNot Nothing) Then
            dt.Dispose()
        End If
        dt = New DataTable

        Try
            ' Chooses the query per table. groups_zones and users_zones load every row unordered,
            ' messages are filtered by sWhere and sorted newest first, and reader_profiles is
            ' filtered and sorted by name. Any other table is filtered only when sWhere is
            ' non-empty and must have a name column to sort on.
            If sTable.Equals("users") Then
            ElseIf sTable.Equals("groups_zones") OrElse sTable.Equals("users_zones") Then
                sCmd = "SELECT * FROM " & sTable
            ElseIf sTable.Equals("messages") Then
                sCmd = "SELECT * FROM " & sTable & " WHERE " & sWhere & " ORDER BY updated_at DESC"
            ElseIf sTable.Equals("reader_profiles") Then
                sCmd = "SELECT * FROM " & sTable & " WHERE " & sWhere & " ORDER BY name"
            ElseIf Not (sWhere = "") Then
                sCmd = "SELECT * FROM " & sTable & " WHERE " & sWhere & " ORDER BY name"
            Else
                sCmd = "SELECT * FROM " & sTable & " ORDER BY name"
            End If

            ' The read uses g_sConn with ReadOnlyString() appended, and never passes a caller's
            ' connection or transaction.
            conn = NewDBConnection(g_sConn & ReadOnlyString(), CType(-1, DB_TYPES))
            conn.Open()
            cmd = NewDbCommand(sCmd, conn)
            dr = cmd.ExecuteReader()
            dt.Load(dr)

            'setting all columns in table so that they are readwrite
            'otherwise the datagrid will treat them as read only
            For i As Integer = 0 To dt.Columns.Count - 1
                ' Loaded columns can come out read-only, which would stop the grid from editing
                ' them.
                dt.Columns(i).ReadOnly = False
            Next
            dr.Close()
            bRet = True
        Catch ex As Exception
        Finally
            CloseCmdAndConn(cmd, conn)
        End Try
        Return bRet

    End Function
#End Region

#Region "Frequently used server calls"
    ''' <summary>
    ''' Fills the zone_occupancy field of each zone that is not outside with the number of users whose current zone it is.
    ''' The rows are only updated in memory, nothing is saved to the database.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FillZoneOccupancyFromUsersDT()
        ' Any exception, such as a row whose updated_at is DBNull in the comparison below,
        ' silently ends the whole pass.
        Try
            Dim lOccupancy As Integer
            Dim sCmd As String = "SELECT * FROM ZONES where zone_outside <> 1"
            Dim sErr As String = ""
            Dim dr As DataRow

            For Each dr In GetDataRowsBySQL(sCmd, Nothing, Nothing, sErr, -1)
                lOccupancy = 0    'reset count for each zone

                ' A zone typed Outside keeps an occupancy of 0 even if it passed the zone_outside
                ' filter.
                If Not dr.Item("zone_type").ToString.Equals("Outside") Then
                    'count the users in this zone 
                    Dim sCmdInside As String = "SELECT * FROM users where current_zone='" & dr.Item("name").ToString.Replace("'", "''") & "'"
                    sErr = ""
                    For Each drinside As DataRow In GetDataRowsBySQL(sCmdInside, Nothing, Nothing, sErr, -1)
                        lOccupancy += 1
                    Next
                End If
                dr.Item("zone_occupancy") = lOccupancy      'write the results to the datarow
                Dim lastAccess As Date = Date.MinValue      'update the 'last activity' value of the zone
                If dr.Item("last_access") Is DBNull.Value = False Then
                    lastAccess = dr.Item("last_access")
                End If
                ' updated_at shows the later of itself and last_access, so the zone shows its most
                ' recent activity.
                If dr.Item("updated_at") < lastAccess Then      'set the last_activity date - if lastaccess in db is more use it
                    dr.Item("updated_at") = lastAccess
                End If
            Next


        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Biometric Operations"
    Public Sub SetUserImageField(ByVal bImageData() As Byte, ByVal iEmpID As Integer, ByVal sFieldName As String, _
              Optional ByVal bIgnoreSize As Boolean = False, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing)
        ' bNewConnection is True when the caller supplied a connection. When it is False, the
        ' method opens one on g_sConn and closes it in Finally, and a caller's connection stays
        ' open.
        Dim bNewConnection As Boolean = (conn IsNot Nothing)

        Dim cmd As DbCommand = Nothing

        Try
            If Not bNewConnection Then
                conn = NewDBConnection(g_sConn, CType(-1, DB_TYPES))
                conn.Open()
            End If
            'for Access(OLEDB) parameter name does not matter as long as it's unique
            'but for SQL Server data access(.net), parameter name must be an exact match
            'of the parameter used in the sql statement

            cmd = NewDbCommand("UPDATE users SET " & sFieldName & "= @" & sFieldName & " where id = @lookup_id", conn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If

            cmd.Parameters.Add(NewDbParameter("@" & sFieldName, DbType.Binary, Nothing, -1))
            cmd.Parameters.Add(NewDbParameter("@lookup_id", DbType.Int32, Nothing, -1))
            cmd.Parameters("@" & sFieldName).Value = bImageData
            cmd.Parameters("@lookup_id").Value = iEmpID
            cmd.ExecuteNonQuery()
            Dim sSQL As String = "update users set updated_at = NOW() WHERE id=" & iEmpID
            ' A second statement on the same connection and transaction bumps updated_at. Its
            ' outcome is not checked, and any exception is shown in a MsgBox.
            ExecuteNonQuery(sSQL, "", conn, trans, 0)
        Catch e As Exception
            MsgBox("Error saving " & sFieldName & "  to database: " & e.Message)
        Finally
            If Not bNewConnection Then
                CloseCmdAndConn(cmd, conn)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Always uses its own connection with no transaction, so the insert commits on its own.
    ''' Returns True only if ExecuteNonQuery returns without throwing; errors are shown in a MsgBox.
    ''' </summary>
    Public Function InsertBiometricRecord(ByVal baRawData() As Byte, ByVal baTemplate() As Byte, ByVal iUserID As Integer, ByVal iBioEngineID As Integer, ByVal sTemplateType As String) As Boolean

        Dim conn As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing

        InsertBiometricRecord = False

        Try
            conn = NewDBConnection(g_sConn, CType(-1, DB_TYPES))
            conn.Open()

            'for Access(OLEDB) parameter name does not matter as long as it's unique
            'but for SQL Server data access(.net), parameter name must be an exact match
            'of the parameter used in the sql statement

            cmd = NewDbCommand("INSERT INTO fingerprints (user_id, template, raw_data, template_type) VALUES(@user_id, @template, @raw_data, @template_type)", conn)
            cmd.Parameters.Add(NewDbParameter("@user_id", DbType.Int32, Nothing, -1))
            cmd.Parameters.Add(NewDbParameter("@template", DbType.Binary, Nothing, -1))
            cmd.Parameters.Add(NewDbParameter("@raw_data", DbType.Binary, Nothing, -1))
            cmd.Parameters.Add(NewDbParameter("@template_type", DbType.String, Nothing, -1))
            cmd.Parameters("@user_id").Value = iUserID
            cmd.Parameters("@template").Value = baTemplate
            cmd.Parameters("@raw_data").Value = baRawData
            cmd.Parameters("@template_type").Value = sTemplateType
            cmd.ExecuteNonQuery()

            InsertBiometricRecord = True
        Catch e As Exception
            MsgBox("Error saving biometric to database: " & e.Message)
        Finally
            CloseCmdAndConn(cmd, conn)
        End Try
    End Function

#End Region

End Module
