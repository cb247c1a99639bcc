Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Management
Imports System.Net
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports ProDotNetZip
Imports Ralvaria.Alerts
Imports Ralvaria.ControlGlobals
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Encryption
Imports Ralvaria.Forms
Imports Ralvaria.ModFTP
Imports Ralvaria.Models
Imports Ralvaria.RFID
Imports Ralvaria.Utilities
Imports Ralvaria.XPressEntry
Imports XPressEntry
Imports XPressReportDVA
Imports XPressReports


Partial Public Module modXpressEntry

#Region "FingerPrint Saving"

    Public Sub SaveFingerPrint(sUserID As String, sTemplateType As String, sRawData As String, sTemplate As String, iFinger As Integer, Optional baFP As Byte() = Nothing, Optional baFPTemplate As Byte() = Nothing, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing)
        ' When the caller passes a connection, the caller also owns it: this method then neither
        ' opens nor closes it.
        Dim bContinueUsingSameDBconnection As Boolean = (Not IsNothing(conn))
        Dim cmd As DbCommand = Nothing

        Try
            If Not bContinueUsingSameDBconnection Then
                conn = NewDBConnection(g_sConn)
                conn.Open()
            End If

            cmd = NewDbCommand("", conn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If
            cmd.CommandText = "INSERT INTO fingerprints (user_id, template, raw_data, template_type, finger, updated_at, created_at) VALUES (@user_id, @template, @raw_data, @template_type, @finger, @updated_at, @created_at)"
            ' Byte arrays take precedence over the base64 strings. An invalid base64 string throws
            ' FormatException, which is caught below.
            If baFP Is Nothing Then baFP = Convert.FromBase64String(sRawData)
            If baFPTemplate Is Nothing Then baFPTemplate = Convert.FromBase64String(sTemplate)
            cmd.Parameters.Add(NewDbParameter("@user_id", DbType.Int32))
            cmd.Parameters.Add(NewDbParameter("@template", DbType.Binary))
            cmd.Parameters.Add(NewDbParameter("@raw_data", DbType.Binary))
            cmd.Parameters.Add(NewDbParameter("@template_type", DbType.Int32))
            cmd.Parameters.Add(NewDbParameter("@finger", DbType.Int32))
            cmd.Parameters.Add(NewDbParameter("@updated_at", DbType.DateTime))
            cmd.Parameters.Add(NewDbParameter("@created_at", DbType.DateTime))

            ' Val parses only a leading number, so a non-numeric id is stored as 0.
            cmd.Parameters("@user_id").Value = CInt(Val(sUserID))
            cmd.Parameters("@template").Value = baFPTemplate
            cmd.Parameters("@raw_data").Value = baFP
            cmd.Parameters("@template_type").Value = CInt(Val(sTemplateType))
            cmd.Parameters("@finger").Value = iFinger
            cmd.Parameters("@updated_at").Value = HelperFunctions.UtcNowForDBInsert()
            cmd.Parameters("@created_at").Value = HelperFunctions.UtcNowForDBInsert()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' The exception is rethrown after the message, so the caller can tell a failed save
            ' from a successful one.
            MsgBox("Error saving fingerprint to database: " & ex.Message)
            Throw
        Finally
            If Not bContinueUsingSameDBconnection Then
                CloseCmdAndConn(cmd, conn)
            End If
        End Try

    End Sub

#End Region

    ''' <summary>
    '''   Return all the doors.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetAllDoors(ByRef serr As String) As List(Of DoorData)
        Dim dt As DataTable = GetDataTableBySQL("SELECT d.*" &
                                                " FROM doors d " &
                                                " WHERE d.deleted_at IS NULL  " &
                                                " ORDER by d.name ASC", conn:=Nothing, trans:=Nothing, sErr:=serr)
        ' Nothing means the query failed, and serr says why; no doors gives an empty list.
        If dt Is Nothing Then
            Return Nothing
        End If
        dt.TableName = "doors"
        Dim lvm As New List(Of DoorData)
        For Each dr As DataRow In dt.Rows
            lvm.Add(New DoorData(dr))
        Next
        Return lvm
    End Function

    ''' <summary>
    '''   Return all the readers
    ''' </summary>
    ''' <returns></returns>
    Public Function GetAllReaderData(bExcludeServerReaders As Boolean, bHandheldsOnly As Boolean, Optional ByRef sErr As String = "") As List(Of ReaderData)
        Dim serverReaders As String = ""
        If bExcludeServerReaders = True Then
            serverReaders = " AND (server_reader=0) "
        End If
        Dim handheldsCriteria As String = ""
        If bHandheldsOnly = True Then
            ' Handhelds are the readers with a non-empty guid.
            handheldsCriteria = " AND (guid IS NOT NULL and guid <> '') "
        End If
        ' rf.deleted_at is tested in the WHERE rather than the JOIN. Readers with no RFID reader
        ' still pass, because their rf columns are NULL, but readers whose linked RFID reader is
        ' soft-deleted are dropped.
        Dim sSQL As String = "SELECT r.name, r.id AS reader_id, rf.id AS rfid_id, rf.name AS rfid_name, r.*" &
                                    " FROM readers r" &
                                    " LEFT JOIN rfid_readers rf ON r.rfid_reader_id = rf.id" &
                                    " WHERE r.deleted_at IS NULL AND rf.deleted_at IS NULL " & serverReaders & handheldsCriteria & " ORDER by r.name asc"
        Dim dt As DataTable = GetDataTableBySQL(sSQL, conn:=Nothing, trans:=Nothing, sErr:=sErr)
        If dt Is Nothing Then
            Return Nothing
        End If
        dt.TableName = "readers"
        Dim lvm As New List(Of ReaderData)
        For Each dr As DataRow In dt.Rows
            lvm.Add(New ReaderData(dr))
        Next
        Return lvm
    End Function


    Public Function GetIDScanReaderCountData(Optional ByRef sErr As String = "", Optional iReaderID As Integer = -1) As Integer
        ' With no licence key or a zero count, no query runs and 0 is returned.
        If String.IsNullOrEmpty(g_sIDScanLicense) Or g_iIDScanLicenseCount <= 0 Then Return 0
        Dim sSQL As String = "SELECT count(*) as count FROM readers where deleted_at IS NULL AND ((id_scan_license IS NOT NULL AND id_scan_license <> '') OR (id_scan_mrz_license IS NOT NULL AND id_scan_mrz_license <> ''))"
        ' Passing a reader id leaves that reader out, so only the licences held by the other
        ' readers are counted; -1 counts all of them.
        If Not iReaderID = -1 Then
            sSQL &= " AND id != " & iReaderID
        End If
        Dim dt As DataTable = GetDataTableBySQL(sSQL, conn:=Nothing, trans:=Nothing, sErr:=sErr)
        ' A failed query also yields 0, so it cannot be told apart from having no licensed
        ' readers; sErr carries the reason.
        If dt Is Nothing Then
            Return 0
        End If

        Dim iCount As Integer = 0
        For Each dr As DataRow In dt.Rows
            iCount = CType(dr("count"), Integer)
        Next
        Return iCount
    End Function

    Public Function GetIDScanLicenseData(Optional ByRef sErr As String = "") As String
        Return g_sIDScanLicense
    End Function

    Public Function GetIDScanMRZLicenseData(Optional ByRef sErr As String = "") As String
        Return g_sIDScanMRZLicense
    End Function

    Public Function GetIDScanLicenseCountData(Optional ByRef sErr As String = "") As Integer
        Return g_iIDScanLicenseCount
    End Function

    Public Function ReplaceRecord(lsFields As List(Of String), loData As List(Of Object), sTable As String, sConnString As String, Optional ByRef iRowsAffected As Integer = 0, Optional ByRef conn As DbConnection = Nothing, Optional ByRef trans As DbTransaction =
        Nothing, Optional ByRef sErr As String = "", Optional bCloseConn As Boolean = True, Optional ByRef iLastInsertedID As Integer = -1) As Boolean
        Dim cmd As DbCommand = Nothing
        Dim bIsCloud As Boolean = False
        ' A count mismatch is accepted only when lsFields is empty.
        If lsFields.Count <> loData.Count Then
            If lsFields.Count <= 0 Then
                'OK to have no data columns
            Else
                sErr = "Data to insert is no good."
                Return False
            End If

        End If

        Try
            If conn Is Nothing Then
                conn = NewDBConnection(sConnString)
                conn.Open()
            End If

            Dim sColumns = ""
            Dim sValueNames = ""

            cmd = conn.CreateCommand()
            If Not IsNothing(trans) Then cmd.Transaction = trans

            For i As Integer = 0 To lsFields.Count - 1
                Dim column As String = lsFields(i)
                ' Nothing becomes DBNull so the column is written as NULL.
                Dim data As Object = CType(IIf(loData(i) Is Nothing, DBNull.Value, loData(i)), Object)
                sColumns &= column & ","

                sValueNames &= "@" & column & ","
                AddNewDBParameter(cmd, "@" & column, data)


            Next
            ' With no fields, sColumns is empty and Substring(0, -1) throws. The Catch turns that
            ' into sErr and a False result.
            sColumns = sColumns.Substring(0, sColumns.Length - 1)
            sValueNames = sValueNames.Substring(0, sValueNames.Length - 1)

            ' sTable and the field names go into the SQL text as they are, so they must be plain
            ' identifiers; only the values are parameters. Parameter names come from the column
            ' names, so each column may appear only once.
            cmd.CommandText = "REPLACE INTO " & sTable & " (" & sColumns & ") VALUES (" & sValueNames & ")"
            iRowsAffected = cmd.ExecuteNonQuery()
            ' This must run on the same connection as the REPLACE, since the last inserted
            ' identity is tracked per connection.
            iLastInsertedID = ExecuteScalarQuery(SQL_LAST_INSERTED_IDENTITY(conn), sConnString, conn)

        Catch ex As Exception
            sErr = "Database insert failed: " & ex.Message
        Finally
            ' When bCloseConn is False, the connection stays open for the caller and only the
            ' command is disposed.
            If bCloseConn Then
                CloseCmdAndConn(cmd, conn)
            Else
                If cmd IsNot Nothing Then cmd.Dispose()
            End If
        End Try
        Return iRowsAffected > 0
    End Function

    Public Sub ApplyMaxLogSizes(iAge As Integer, iSize As Integer)
        'Log Age-based Pruning, skip if 0
        If g_iConnType = DB_TYPES.SQL_Lite Then
            If iAge > 0 Then
                AddToAppSpecificDatabaseLog("Deleting Server Logs by age = " & iAge)
                ' SQLite's datetime('now') is UTC. With iAge = 30, rows created more than 30 days
                ' ago are deleted.
                Dim ssql As String = "DELETE from server_logs WHERE created_at < datetime('now', '-" & iAge & " days')"
                ExecuteNonQuery(ssql)
            End If

            'Log Size-based Pruning, skip if 0
            If iSize > 0 Then
                AddToAppSpecificDatabaseLog("Deleting Server Logs by size = " & iSize)
                ' SQLite accepts OFFSET only after a LIMIT, so the huge LIMIT stands for no limit.
                ' Every row past the newest iSize by created_at is deleted; with iSize = 1000 the
                ' newest 1000 stay.
                Dim ssql As String = "DELETE FROM server_logs WHERE id IN (select id from server_logs order by created_at DESC LIMIT 999999999 OFFSET " & iSize & ")"
                ExecuteNonQuery(ssql)
            End If
            Return
        End If

        'Log Age-based Pruning, skip if 0
        If iAge > 0 Then
            Dim cmd As DbCommand = Nothing
            AddToAppSpecificDatabaseLog("Deleting Server Logs by age = " & iAge)
            Dim conn As DbConnection = NewDBConnection(g_sConn)
            Try
                conn.Open()
                ' The cutoff is built from the service's UTC clock and sent as a literal.
                cmd = NewDbCommand("DELETE from server_logs WHERE created_at < DATEADD(day, -" & iAge & ", '" & Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss.FFF") & "')", conn)
                ' The timeout is 600 seconds because a single DELETE over a large log table can
                ' run long.
                cmd.CommandTimeout = 600
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                ' Errors are logged rather than thrown, so the size step below still runs.
                AddToAppSpecificDatabaseLog("Error  Deleting Server Logs by age = " & iAge & vbNewLine & GetExceptionText(ex), Logging.LOG_TYPE.[Error])
            Finally
                If Not conn Is Nothing Then
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                    End If
                    conn.Dispose()
                    conn = Nothing
                End If
                If cmd IsNot Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
            End Try
            AddToAppSpecificDatabaseLog("Done Deleting Server Logs by age = " & iAge)
        End If

        'Log Size-based Pruning, skip if 0
        If iSize > 0 Then
            Dim cmd As DbCommand = Nothing
            AddToAppSpecificDatabaseLog("Deleting Server Logs by size = " & iSize)
            Dim conn As DbConnection = NewDBConnection(g_sConn)
            Try
                conn.Open()
                ' Keeps the newest iSize rows by id. With iSize = 500, the row numbered 500 is the
                ' 500th-highest id, and every lower id is deleted. If there are fewer than iSize
                ' rows, the subquery is empty, id < NULL matches nothing, and no row is deleted.
                cmd = NewDbCommand("DELETE FROM server_logs where id < (SELECT id FROM (SELECT (ROW_NUMBER() OVER (ORDER BY id DESC)) AS RowNum, id FROM server_logs) as T WHERE T.RowNum=" & iSize & ")", conn)
                cmd.CommandTimeout = 600
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                AddToAppSpecificDatabaseLog("Error  Deleting Server Logs by size = " & iSize & vbNewLine & GetExceptionText(ex), Logging.LOG_TYPE.[Error])
            Finally
                If Not conn Is Nothing Then
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                    End If
                    conn.Dispose()
                    conn = Nothing
                End If
                If cmd IsNot Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
            End Try
        End If
    End Sub

    Public Function ClearReaderCredential(iReaderID As Integer, ByRef sErr As String) As Boolean
        ' Only -1 is rejected. Any other id runs, and an id with no row returns False because
        ' nothing was updated.
        If (iReaderID = -1) Then
            sErr = "Invalid Input Data.  Reader_id: " & iReaderID
            Return False
        End If
        ' The credential is cleared to an empty string, not NULL.
        Dim sSQL As String = "UPDATE readers set credential = '' WHERE id=" & iReaderID
        Return ExecuteNonQuery(sSQL, sErr) > 0
    End Function

    ''' <summary>
    '''   Saves The Reader Handheld Guid and Credential into the DB
    '''   *Used in the Handheld Wizard*
    ''' 
    ''' 2024-04-25 Note: Changed this to an "Add" function.
    '''                      If HH already saved
    '''                        OR
    '''                      there is an existing record with the handheld's Guid,
    '''                        Then just UPDATE the existing reader record.
    '''                      Else
    '''                        Create a new reader record if hh does not already exist in the db.
    '''                   
    '''                      In the previous, original version, if there was not an existing HH GUID in the db,
    '''                      creating a NEW HH record in the db, when calling this with a handhold
    '''                      Wizard-Authorization,
    '''                      UPDATE the LAST READER RECORD IF GUID IN READER=''
    '''                      
    '''                      So on the first run, the GUID for the CHW record was blank, so it just used the last blank one in the db.
    '''                      So in production, we have multiple HH records with a blank GUID.
    ''' </summary>
    ''' <param name="iReaderID"></param>
    ''' <param name="sCred"></param>
    ''' <param name="sGUID"></param>
    ''' <param name="sName"></param>
    ''' <param name="bHandheldWizard"></param>
    ''' <param name="sErr"></param>
    ''' <returns></returns>
    Public Function SaveOrUpdateReaderCredentialAndGUID(ByRef iReaderID As Integer, sCred As String, sGUID As String, sName As String, bHandheldWizard As Boolean, ByRef sErr As String) As Boolean
        ' The reader lookup, the save and the door link all use the one connection opened below.
        ' trans stays Nothing, so nothing is rolled back on failure.
        Dim bSuccess As Boolean = False

        Dim sSQL As String = ""
        Dim conn As DbConnection = Nothing, trans As DbTransaction = Nothing
        Dim lparams As New List(Of System.Data.Common.DbParameter)

        lparams.Add(NewDbParameter("@id", DbType.Int32, iReaderID, g_iConnType))

        Try
            conn = NewDBConnection(g_sConn)
            conn.Open()

            'Determine if the reader already is present in HH Wizard-setup form (iReaderID >0)
            'or was the reader somehow created in the console DB table? Or deleted?
            Dim dr As DataRowCollection = GetDataRowsBySQL("SELECT * FROM readers where id = @id", lparams, conn, trans)

            'Else if Reader isn't yet in readers table, create it, but as long as there's not another with the same guid, and not same ID
            Dim fieldz As New List(Of String)
            Dim data As New List(Of Object)
            fieldz.Add("name")
            data.Add(sName)
            fieldz.Add("guid")
            data.Add(sGUID)
            fieldz.Add("credential")
            ' A blank credential is sent as Nothing rather than as "".
            If sCred = "" Then
                'NOTE Don't obliterate an existing credential with a blank!  If handheld records already exist, 
                '     then see if we don't want to obliterate the credential with blank?  
                '     Maybe we wouldn't want to point out an RFID or pin on a Handheld ever, 
                '     so that's probably ok.
                data.Add(Nothing)
            Else
                'CRITICAL to not COMPLETELY OVERWRITE THE PREVIOUS, because if you're 
                '             creating a new HH credential, then you've probably lost the
                '             sub-credential encryption-key-credential to your previously-known
                '             handhield creds.
                data.Add(sCred)
            End If
            fieldz.Add("updated_at")
            data.Add(HelperFunctions.UtcNowForDBInsert())
            ' created_at and deleted_at are set only on insert, so an existing reader keeps its
            ' created_at and its deleted state.

            ' Only the id decides between update and insert. The guid is not looked up here.
            If dr.Count > 0 Then
                Dim sWhere As String = "WHERE id = " & iReaderID
                If UpdateRecord(
                    fieldz,
                    data, "readers", g_sConn,
                    sWhere, 0, conn, trans, sErr, False
                    ) Then
                    bSuccess = True
                Else
                    bSuccess = False
                End If
            Else
                '' INSERT THE NEW ID

                'Existing reader records need an "Enabled" profile setup, 
                'or  the READER WON'T DOWNLOAD TO THE HANDHELD,
                'So we will set it to the default profile here if need be.
                Dim iProfileID As Integer = -1
                ' A configured profile id above 0 wins; otherwise the profile named "Default" is
                ' looked up.
                If g_Settings.HandheldSetupReaderProfileID > 0 Then
                    iProfileID = g_Settings.HandheldSetupReaderProfileID
                Else
                    iProfileID = GetIDFromField("Default", "reader_profiles", "name", 1, False, conn, trans, False)
                End If
                ' The profile is set only on insert, so an existing reader keeps its profile.
                fieldz.Add("profile_id")
                data.Add(iProfileID)
                fieldz.Add("created_at")
                data.Add(HelperFunctions.UtcNowForDBInsert())
                fieldz.Add("deleted_at")
                data.Add(DBNull.Value)

                If InsertRecord(
                    fieldz,
                    data, "readers", g_sConn,
                    0, conn, trans, sErr, False, iReaderID
                    ) Then
                    bSuccess = True
                Else
                    bSuccess = False
                End If
            End If

            If bHandheldWizard Then
                'if we add a handheld WIZARD then add a door for them, too.
                If bSuccess AndAlso g_Settings.HandheldSetupAutoCreateDoors Then
                    ' FindOrCreateDoor opens its own connections. The door is named after the
                    ' reader, e.g. "Gate HH" gives "Gate HH Door", and an existing door with that
                    ' name is reused.
                    Dim iDoorID As Integer = FindOrCreateDoor(sName & " Door")

                    ' Link reader to door
                    '2030-04-21 Note- The below WAS Updating the the LAST CREATED READER IN THE DB.  We changed it to specifically add to the same reader that was added to the Readers table.
                    Dim sDoorSQL As String = "UPDATE readers set updated_at=NOW(), door_id=" & iDoorID & " WHERE id=" & iReaderID
                    ' trans is always Nothing here, so the reader save and this link are separate
                    ' statements. bSuccess reflects only the reader save, since this result is not
                    ' checked.
                    ExecuteNonQuery(sDoorSQL, sErr, conn, trans)
                End If
            End If
        Catch ex As Exception
            bSuccess = False
            sErr = "Save Reader Credential : " & ex.Message & " : " & sSQL
        Finally
            If Not conn Is Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If

        End Try
        Return bSuccess
    End Function

    ''' <summary>
    '''   If A Door is found with the given name then return it.
    '''   Else create a door with the given name and return it.
    ''' </summary>
    ''' <param name="sDoorName"></param>
    ''' <returns></returns>
    Public Function FindOrCreateDoor(sDoorName As String) As Integer
        Dim iID As Integer = -1

        Dim lparams As New List(Of System.Data.Common.DbParameter)
        Dim sSQL As String = "SELECT * FROM doors where name =@name"

        lparams.Add(NewDbParameter("name", DbType.String, sDoorName))
        Dim drDoors As System.Data.DataRowCollection = GetDataRowsBySQL(sSQL, lparams, Nothing, Nothing)
        ' The name match includes soft-deleted doors, so a deleted door is brought back instead of
        ' a second one being made. When several doors match, the first row wins.
        If Not drDoors Is Nothing AndAlso drDoors.Count > 0 Then
            iID = NullToInt(drDoors(0)("id"))
            If Not IsDBNull(drDoors(0)("deleted_at")) Then
                'If we are already set to deleted.  then just UNDELETE it.
                sSQL = "update doors set updated_at=NOW(), deleted_at=NULL WHERE id=" + iID.ToString
                ExecuteNonQuery(sSQL)
            End If
        Else
            'create the door
            Dim lvm As New List(Of String)
            Dim lvData As New List(Of Object)

            lvm.Add("name")
            lvData.Add(sDoorName)

            Dim iZone1ID As Integer
            iZone1ID = ExecuteScalarQuery("SELECT id from zones where zone_outside <> 0 and deleted_at IS NULL LIMIT 1")
            ' A 0 result is taken as no matching zone and stored as -1. Zone 1 gets an outside
            ' zone, zone 2 an inside one.
            If iZone1ID = 0 Then iZone1ID = -1
            Dim iZone2ID As Integer
            iZone2ID = ExecuteScalarQuery("SELECT id from zones where zone_outside = 0 and deleted_at IS NULL LIMIT 1")
            If iZone2ID = 0 Then iZone2ID = -1

            lvm.Add("zone_1_id")
            lvData.Add(iZone1ID)
            lvm.Add("zone_2_id")
            lvData.Add(iZone2ID)


            lvm.Add("created_at")
            lvData.Add(HelperFunctions.UtcNowForDBInsert())
            lvm.Add("updated_at")
            lvData.Add(HelperFunctions.UtcNowForDBInsert())
            InsertRecord(lvm, lvData, "doors", g_sConn, 0, Nothing, Nothing, "", True, iID)
        End If

        Return iID
    End Function
    Public Function ClearAllReaderCredentials(ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = False
        Dim sSQL As String = ""

        Try

            sSQL = "UPDATE readers SET credential='', updated_at = NOW();"
            ' There is no WHERE, so every reader row is cleared, deleted or not. A result of 0
            ' affected rows still counts as success.
            If ModDatabase.ExecuteNonQuery(sSQL, "") >= 0 Then
                ' sErr is filled on success too and carries the statement.
                sErr = "Credentials Cleared: " & sSQL
                bSuccess = True
            Else
                sErr = "SQL did not clear credentials: " & sSQL
                bSuccess = False
            End If

        Catch ex As Exception
            bSuccess = False
            sErr = "Clear All Reader Credentials : " & ex.Message & " : " & vbNewLine & sSQL
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    '''   Create the SQL WHERE clause from the give field names and search term.
    ''' </summary>
    ''' <param name="sFields"> The list of field names to be compared using 'LIKE'.</param>
    ''' <param name="sSearchTerm">A space delimited string to search on.</param>
    ''' <param name="bIncludeWHERE"> Whether or not the returned string should start with ' WHERE ' </param>
    ''' <returns></returns>
    Public Function CreateSqlWHERE(sFields As List(Of String), sSearchTerm As String, Optional bIncludeWHERE As Boolean = True) As String
        Dim sWHERE As String = ""
        ' An empty search term returns "" even when bIncludeWHERE is True.
        If sSearchTerm <> "" Then
            ' The term is split on single spaces, so two spaces in a row give an empty term whose
            ' LIKE '%%' matches any non-NULL value. Each term must match at least one field, and
            ' every term must match. For example, fields {first, last} and "jo sm" give " WHERE
            ' ((first LIKE '%jo%' OR last LIKE '%jo%') AND (first LIKE '%sm%' OR last LIKE
            ' '%sm%'))".
            Dim sSearchSplitSpace() As String = Split(sSearchTerm, " ")
            For Each sSS As String In sSearchSplitSpace
                sWHERE &= "("
                For Each sField As String In sFields
                    ' Quotes are doubled, but % and _ in a term still act as LIKE wildcards. Field
                    ' names are inserted exactly as given.
                    sWHERE &= (sField & " LIKE '%" & sSS.Replace("'", "''") & "%' OR ")
                Next
                ' sFields must not be empty: a lone "(" is shorter than " OR ", so the Substring
                ' throws.
                sWHERE = sWHERE.Substring(0, sWHERE.Length - " OR ".Length) & ") AND "
            Next
            sWHERE = IIf(bIncludeWHERE, " WHERE ", "") & " (" & sWHERE.Substring(0, sWHERE.Length - " AND ".Length) & ")"

        End If
        Return sWHERE
    End Function

End Module
