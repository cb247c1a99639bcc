Imports System.Data.Common
Imports System.Drawing.Imaging
Imports System.Data
Imports System.Drawing
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports BCrypt.Net
Imports System.Linq
Imports System.Collections.Generic
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Utilities.modGeneral
Imports Ralvaria.Utilities.modMath
Imports Ralvaria.Utilities.modByteFunctions
Imports System.Data.SQLite
Imports Ralvaria.Encryption
Imports Ralvaria.Models
Imports Ralvaria.RFID
Imports XPressEntry
Imports XPressEntry.modLoggedInUser
Imports Ralvaria.Forms.modImageProcessing

Partial Module modDatabaseXPE

#Region "DATABASE MAINTENANCE"
#Region "Migrations"

    ''' <summary>
    ''' Sets every NULL in a BOOLEAN-typed column to 0, in every table named in
    ''' g_htTableCreateStatements. It returns False as soon as the schema read or any UPDATE fails,
    ''' and False with sErr set if an exception is thrown. Updates already made stay in place,
    ''' because the UPDATEs are sent without a transaction.
    ''' </summary>
    Private Function RunMigrationConvertBooleanToNotNull(conn As System.Data.Common.DbConnection, trans As System.Data.Common.DbTransaction, ByRef sErr As String) As Boolean
        Dim bPass As Boolean = True
        Try
            Dim sSettingsSchem As String = GetTableSchema("settings", conn)
            ' An empty schema for the settings table stops the whole step before any table is
            ' touched.
            If sSettingsSchem = "" Then Return False

            For Each sTable As String In g_htTableCreateStatements.Keys
                'get all the fields of the table
                Dim fields As System.Data.DataRowCollection = GetDataRowsBySQL("PRAGMA table_info(" & sTable & ");", conn, trans, sErr)
                ' A table whose column list cannot be read aborts the walk, leaving later tables
                ' unconverted.
                If fields Is Nothing Then Return False

                'for each field,
                For Each fieldrow As System.Data.DataRow In fields
                    'if its a boolean
                    Dim sFieldName As String = NullToString(fieldrow("name"))
                    Dim sFieldType As String = NullToString(fieldrow("type"))
                    ' The match is case-sensitive and uses the declared type text, so "BOOLEAN"
                    ' and "BOOLEAN NOT NULL" both match, but "boolean" does not.
                    If sFieldType.StartsWith("BOOLEAN") Then
                        'run sql to update to set null to 0
                        Dim sSQL = "UPDATE " & sTable & " SET " & sFieldName & "=0 WHERE " & sFieldName & " IS NULL "
                        ' A negative result from ExecuteNonQuery counts as failure.
                        If ExecuteNonQuery(sSQL, sErr, conn) < 0 Then Return False
                    End If
                Next
            Next

        Catch ex As Exception
            ' bPass only turns False here. Every other failure leaves through an early Return
            ' False.
            bPass = False
            sErr = GetExceptionText(ex)
        End Try
        Return bPass
    End Function
#End Region

#Region "Clean Up Database"

    ''' <summary>
    ''' Adds one column to the two SQL fragments that CleanUpInvalidDateTimes builds. It appends a
    ''' test for a trailing 'Z' to sCountWhere and returns a SET clause that strips it. For
    ''' "updated_at" it appends "(substr(updated_at,length(updated_at) , 1) = 'Z') OR " and returns
    ''' "updated_at=rtrim(updated_at,'Z'),".
    ''' </summary>
    Private Function ClearTimeZone(sfield As String, ByRef sCountWhere As String) As String
        ' Each term ends in " OR ". The caller removes the last 4 characters once all columns are
        ' added.
        sCountWhere &= "(substr(" & sfield & ",length(" & sfield & ") , 1) = 'Z') OR "
        ' rtrim strips every trailing 'Z', not just one, and leaves a value without one unchanged.
        ' The returned clause ends with a comma the caller trims.
        Return sfield & "=rtrim(" & sfield & ",'Z'),"
    End Function

    ''' <summary>
    ''' Removes trailing 'Z' markers from the known date columns of every table, all inside one
    ''' transaction. It returns False only when an exception is thrown.
    ''' </summary>
    Public Function CleanUpInvalidDateTimes()
        Dim conn As System.Data.Common.DbConnection = Nothing
        Dim trans As System.Data.Common.DbTransaction = Nothing
        Dim sErr As String = ""
        Dim bPass As Boolean = True

        Try

            conn = NewDBConnection(g_sConn)
            conn.Open()
            ' The transaction is committed in Finally, so work done before an exception is kept.
            trans = conn.BeginTransaction

            For Each sTable As String In g_htTableCreateStatements.Keys
                'figure out if this table has timestamp fields that hold utc dates, if so, remove the Z from them.
                Dim fields = GetTableFieldsList(sTable, conn, trans)

                Dim sSQL As String = ""
                Dim sCountWhere As String = ""
                ' Only the listed column names are handled. A table with none of them gives an
                ' empty sSQL and is skipped.
                If fields.Contains("updated_at") Then sSQL &= ClearTimeZone("updated_at", sCountWhere)
                If fields.Contains("zone_updated_at") Then sSQL &= ClearTimeZone("zone_updated_at", sCountWhere)
                If fields.Contains("created_at") Then sSQL &= ClearTimeZone("created_at", sCountWhere)
                If fields.Contains("deleted_at") Then sSQL &= ClearTimeZone("deleted_at", sCountWhere)
                If fields.Contains("timestamp") Then sSQL &= ClearTimeZone("timestamp", sCountWhere)
                If fields.Contains("starts_at") Then sSQL &= ClearTimeZone("starts_at", sCountWhere)
                If fields.Contains("ends_at") Then sSQL &= ClearTimeZone("ends_at", sCountWhere)
                If fields.Contains("start_date") Then sSQL &= ClearTimeZone("start_date", sCountWhere)
                If fields.Contains("end_date") Then sSQL &= ClearTimeZone("end_date", sCountWhere)
                If fields.Contains("date_start") Then sSQL &= ClearTimeZone("date_start", sCountWhere)
                If fields.Contains("date_end") Then sSQL &= ClearTimeZone("date_end", sCountWhere)
                If fields.Contains("activation_date") Then sSQL &= ClearTimeZone("activation_date", sCountWhere)
                If fields.Contains("expiration_date") Then sSQL &= ClearTimeZone("expiration_date", sCountWhere)

                'make sure we have some fields
                If sSQL <> "" Then


                    'remove trailing comma
                    sSQL = sSQL.TrimEnd(",")
                    ' Removes the final " OR ". For a table with updated_at and created_at, the
                    ' WHERE becomes "(…updated_at… = 'Z') OR (…created_at… = 'Z')".
                    sCountWhere = sCountWhere.Substring(0, sCountWhere.Length - 4)
                    Dim idField As String = "id"
                    ' For the settings table, updated_at is counted instead of id.
                    If sTable = "settings" Then idField = "updated_at"
                    Dim iCount As Integer = ExecuteScalarQuery("SELECT COUNT(" & idField & ") FROM " & sTable & " WHERE " & sCountWhere, "", conn, trans, sErr)
                    ' The count only decides whether to run the UPDATE. The UPDATE itself has no
                    ' WHERE and rewrites every row, which is harmless because rtrim leaves values
                    ' without 'Z' as they were.
                    If iCount > 0 Then
                        sSQL = "UPDATE " & sTable & " SET " & sSQL
                        ExecuteNonQuery(sSQL, sErr, conn, trans)
                    End If

                End If
            Next
        Catch ex As Exception
            AddToAppSpecificDatabaseLog(GetExceptionText(ex), LOG_TYPE.LOG_ERROR)
            bPass = False
        Finally
            If Not trans Is Nothing Then
                trans.Commit()
                trans.Dispose()
                trans = Nothing
            End If
            If Not conn Is Nothing Then
                If conn.State = ConnectionState.Open Then conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try
        Return bPass

    End Function

#End Region

#End Region


    ''' <summary>
    ''' Reads settings.value for the row whose name equals field, on a connection opened here.
    ''' Single quotes in field are doubled before they go into the SQL text.
    ''' </summary>
    Private Function LoadSetting(field As String, objDefault As Object)
        Dim bPass As Boolean = True
        Dim conn As System.Data.Common.DbConnection = Nothing

        ' bPass is never set True again, so the Finally block always closes and disposes the
        ' connection.
        bPass = False

        'open our database
        conn = NewDBConnection(g_sConn)
        conn.Open()

        Try

            'this line may cause a problem before the upgrade
            Dim ret = GetFieldFromWhereClause("WHERE name='" & Replace(field, "'", "''") & "'", "settings", "value", objDefault, conn, Nothing)
            ' A stored NULL comes back as Nothing rather than objDefault. objDefault is used only
            ' when no row matches or an error occurs.
            If TypeOf ret Is DBNull Then Return Nothing
            Return ret
        Catch ex As Exception
            Return objDefault
        Finally
            If bPass = False Then
                conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns one value of sField from sTable, with sWhere appended as given, so sWhere must
    ''' include its own WHERE keyword and escaping. When several rows match, the value from the last
    ''' row read wins. When none match, or an error is logged, objDefault is returned.
    ''' </summary>
    Private Function GetFieldFromWhereClause(sWhere As String, sTable As String, sField As String, objDefault As Object, conn As System.Data.Common.DbConnection, trans As System.Data.Common.DbTransaction) As Object
        Dim rst1 As System.Data.Common.DbDataReader = Nothing
        Dim cmd As System.Data.Common.DbCommand = Nothing
        Dim sSQL As String = ""
        Dim bHasRows As Boolean = False
        Dim ret As Object = Nothing

        'if we aren't givein a connection, then make our own one.
        Dim bConnSupplied As Boolean = True
        ' A connection passed in stays owned by the caller and is not closed here. Only one
        ' created inside this function is closed in Finally.
        If conn Is Nothing Then bConnSupplied = False

        Try

            'avoid returning a hex value for a GUID
            If sTable = "users" And sField = "name" Then
                sSQL = "Select " + GetSQLForFullName() + " AS FieldValue FROM " & sTable & " " & sWhere
            Else
                sSQL = "Select " & sField & " As FieldValue FROM " & sTable & " " & sWhere
            End If

            If Not bConnSupplied Then
                conn = NewDBConnection(g_sConn)
                conn.Open()
            End If
            cmd = NewDbCommand(sSQL, conn)
            If Not trans Is Nothing Then cmd.Transaction = trans
            rst1 = cmd.ExecuteReader

            ' Every row is read and each one overwrites ret, so the final value comes from the
            ' last row the reader returns.
            If rst1.HasRows Then
                Do While rst1.Read()
                    ret = rst1("FieldValue")
                    bHasRows = True
                Loop
            End If
            rst1.Close()

            ' bHasRows tells "no row" apart from "row holding NULL". A NULL row keeps the DBNull
            ' value instead of falling back to objDefault.
            If bHasRows = False Then
                ret = objDefault
            End If

        Catch ex As Exception
            ' Errors are logged and hidden from the caller, who only sees objDefault.
            ret = objDefault
            AddToAppSpecificDatabaseLog(GetExceptionText(ex), LOG_TYPE.LOG_ERROR)

        Finally
            ' CloseCmdAndConn runs only for a connection opened here.
            If bConnSupplied = False Then
                CloseCmdAndConn(cmd, conn)
            End If
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Lets a caller show progress text on a control while thumbnails are built. The control and
    ''' the message are passed back to the delegate unchanged.
    ''' </summary>
    Public Delegate Sub UpdateUIDelegate(ctl As Windows.Forms.Control, sUpdateStatus As String)

    ''' <summary>
    ''' will look for photos in the pictures table, that don't have thumbnails and create them. 
    ''' </summary>
    Public Function ConvertPicturesToThumbnails(ByRef sResult As String, Optional ctlUpdate As Windows.Forms.Control = Nothing, Optional ByRef conn As System.Data.Common.DbConnection = Nothing, Optional ByRef trans As System.Data.Common.DbTransaction = Nothing, Optional iThumbQuality As Integer = 50, Optional iThumbSIZE As Integer = 200, Optional cbUpdateUI As UpdateUIDelegate = Nothing) As Boolean
        ' Stays False when no picture row needs thumbnails. Once any row is found it is True, even
        ' if every row then fails, so the number converted is reported through sResult instead.
        Dim bFoundImageToConvert As Boolean = False
        Dim jea As EncoderParameters = Nothing
        Dim jeb As ImageCodecInfo = Nothing
        Dim tjea As EncoderParameters = Nothing
        Dim tjeb As ImageCodecInfo = Nothing
        Dim sSQLGetPics As String = ""
        ' On SQLite the picture column is cast to BLOB, so the row value can be read as a Byte
        ' array below.
        If g_iConnType = DB_TYPES.SQLITE Then
            sSQLGetPics = "SELECT pictures.id as picture_id, CAST(pictures.picture AS BLOB) as picture FROM pictures WHERE (thumbnails_created = 0 OR thumbnails_created IS NULL) AND picture IS NOT NULL;"
        Else
            sSQLGetPics = "SELECT pictures.id as picture_id, pictures.picture               as picture FROM pictures WHERE (thumbnails_created = 0 OR thumbnails_created IS NULL) AND picture IS NOT NULL;"
        End If

        ' bClose records whether the connection was created here. Only then is the transaction
        ' committed and the connection closed. A caller-supplied connection given no transaction
        ' gets one started below and handed back through the ByRef trans, for the caller to
        ' commit.
        Dim bClose As Boolean = (conn Is Nothing)
        Dim cmdDataAdp As System.Data.Common.DbDataAdapter = Nothing
        Dim dt As System.Data.DataTable = Nothing
        Dim iCount As Integer = 0

        Try

            If Not cbUpdateUI Is Nothing Then cbUpdateUI.Invoke(ctlUpdate, "Finding New Thumbnails")
            If conn Is Nothing Then
                conn = NewDBConnection(g_sConn)
                conn.Open()
            End If
            If trans Is Nothing Then
                trans = conn.BeginTransaction
            End If
            cmdDataAdp = NewDbDataAdapter(sSQLGetPics, conn)
            If Not trans Is Nothing Then
                cmdDataAdp.SelectCommand.Transaction = trans
            End If
            dt = New DataTable
            cmdDataAdp.Fill(dt)

            ' One parameterised command is prepared once and reused for each row. Its parameters
            ' are filled by position below, so their order must stay size, thumbnail, tiny, id.
            Dim bmpUpdate As System.Data.Common.DbCommand = NewDbCommand("UPDATE pictures SET picture_size=@picture_size, thumbnails_created=1, thumbnail=@thumbnail, tiny=@tiny WHERE pictures.id=@picture_id", conn)
            If Not trans Is Nothing Then
                bmpUpdate.Transaction = trans
            End If
            ' The values are placeholders. Each row sets real values through Parameters.Item(0) to
            ' Item(3).
            bmpUpdate.Parameters.Add(NewDbParameter("@picture_size", DbType.Int32, Nothing))
            bmpUpdate.Parameters.Add(NewDbParameter("@thumbnail", DbType.Binary, Nothing))
            bmpUpdate.Parameters.Add(NewDbParameter("@tiny", DbType.Binary, Nothing))
            bmpUpdate.Parameters.Add(NewDbParameter("@picture_id", DbType.Int32, Nothing))

            Dim iRows As Integer = 0
            For Each dr As DataRow In dt.Rows
                bFoundImageToConvert = True
                iRows = iRows + 1

                Dim sErr As String = ""
                If Not cbUpdateUI Is Nothing Then cbUpdateUI.Invoke(ctlUpdate, "Updating Thumbnail " & iRows & "/" & dt.Rows.Count)

                Try
                    ' Throws for a value that is not a Byte array. The inner Catch logs this and
                    ' skips the row.
                    Dim byPicture As Byte() = CType(dr.Item("picture"), Byte())

                    ' Rows whose bytes are not a valid image are deleted, not just skipped, so
                    ' they are not picked up again on the next run. They are not counted in
                    ' iCount.
                    If IsValidImage(byPicture) = False Then
                        'delete bad picture
                        ExecuteNonQuery("DELETE FROM pictures WHERE id=" & dr.Item("picture_id"), "", conn, trans)
                        Continue For
                    End If

                    ' The main thumbnail uses the caller's size and quality, by default 200 and
                    ' 50.
                    Dim byThumbnail = ConvertPictureToThumbnail(byPicture, iThumbSIZE, iThumbQuality, False, jea, jeb)

                    ' A second, smaller image for the tiny column, made with size 50 and quality
                    ' 80.
                    Dim bytet = ConvertPictureToThumbnail(byPicture, 50, 80, True, tjea, tjeb)

                    Dim bRet As Boolean
                    ' For connection type 1 the blobs are written into the SQL text as 0x hex
                    ' literals instead of through bmpUpdate, and the users row is not touched.
                    If g_iConnType = 1 Then

                        Dim sThumbnailHexString As String = "0x" & BytesToHexString(byThumbnail).ToString
                        Dim sTinyHexString As String = "0x" & BytesToHexString(bytet).ToString
                        Dim sSizeHexString As String = byPicture.Length

                        bRet = ExecuteNonQuery("UPDATE pictures SET thumbnail=" & sThumbnailHexString & ", tiny=" & sTinyHexString & ", picture_size=" & sSizeHexString & " WHERE pictures.id=" & dr.Item("picture_id"), sErr, conn, trans)


                    ElseIf g_iConnType = DB_TYPES.SQLITE Or g_iConnType = DB_TYPES.MYSQL Then
                        ' Parameter positions match the order they were added above. A different
                        ' order would write the thumbnail into the wrong column.
                        bmpUpdate.Parameters.Item(0).Value = byPicture.Length
                        bmpUpdate.Parameters.Item(1).Value = byThumbnail
                        bmpUpdate.Parameters.Item(2).Value = bytet
                        bmpUpdate.Parameters.Item(3).Value = dr.Item("picture_id")
                        bRet = bmpUpdate.ExecuteNonQuery

                        'users that have a blank picture, they got an error.
                        ExecuteNonQuery("Update users set updated_at=NOW() where picture_id=" & dr.Item("picture_id"), "", conn, trans)
                    End If

                Catch ex As Exception
                    'most of the time we get a corrupt image error. its handled above
                    AddToAppSpecificDatabaseLog(GetExceptionText(ex), LOG_TYPE.LOG_ERROR)
                    ' A failing row is logged and skipped without being counted, and the loop
                    ' carries on with the next picture.
                    Continue For
                End Try
                ' Counts rows that reached a write branch. iCount feeds the message in sResult.
                iCount = iCount + 1
            Next

            ' For example, 3 converted rows give "3 images converted to thumbnails!".
            If iCount > 0 Then
                sResult = iCount & " images converted to thumbnails!"
            Else
                sResult = "No images to convert to thumbnails."
            End If


        Catch ex As Exception
            sResult = "Error Converting! : " & ex.Message
        Finally
            ' A caller that passed its own connection keeps it open and must commit the
            ' transaction itself.
            If bClose Then
                If Not trans Is Nothing Then trans.Commit()
                If Not conn Is Nothing Then
                    If conn.State = ConnectionState.Open Then conn.Close()
                    conn.Dispose()
                    conn = Nothing
                End If
            End If
            If Not cmdDataAdp Is Nothing Then cmdDataAdp.Dispose()
            If Not dt Is Nothing Then dt.Dispose()
        End Try
        ' The caller learns whether any candidate rows existed. The outcome is in sResult.
        Return bFoundImageToConvert


    End Function

#Region "Xpress Entry Login"

    ''' <summary>
    ''' Looks up an active login by username, or by an active NT id linked through logins_ntids. It
    ''' returns the user's role data on success and Nothing for a blank name, no match or a failed
    ''' check. Only the first matching row is used.
    ''' </summary>
    Public Function GetXpressEntryLoginInfo(sUserName As String, sPassword As String) As LoggedInUserRoleData
        If String.IsNullOrWhiteSpace(sUserName) Then
            Return Nothing
        End If

        ' The name is passed as the parameter @login and matched against both logins.username and
        ' logins_ntids.ntid, so either form of name finds the same login.
        Dim sSQL As String = "SELECT " & SQL_USERS_LOGIN_FIELDS() & ",logins_ntids.sid,logins_ntids.ntid " _
       & "FROM logins INNER JOIN roles ON roles.id = logins.role_id  LEFT JOIN users ON logins.user_id = users.id   LEFT JOIN client_settings r_settings ON roles.client_settings_id = r_settings.id   LEFT JOIN logins_ntids on logins_ntids.login_id = logins.id And logins_ntids.deleted_at Is NULL  WHERE (logins.username = @login Or logins_ntids.ntid = @login) And logins.deleted_at Is NULL"

        Dim args As New List(Of DbParameter)
        args.Add(NewDbParameter("login", DbType.String, sUserName))

        ' A Nothing result from GetDataTableBySQL is treated the same as no rows.
        Dim dtUser = GetDataTableBySQL(sSQL, args)
        If dtUser IsNot Nothing AndAlso dtUser.Rows.Count > 0 Then

            Dim dr As DataRow = dtUser.Rows(0)
            Dim ntid As String = NullToString(dr("ntid"), "")
            Dim sid As String = NullToString(dr("sid"), "")

            ' A NULL encryption_method becomes -1. That matches no case in VerifyPass, so the
            ' password check fails and only the NT id path below can succeed.
            Dim encryptionMethod As eXPEEncryptionMethod = NullToInt(dr("encryption_method"), -1)
            ' The stored password is compared using the method recorded for that login, which lets
            ' SHA1 and bcrypt logins live side by side.
            Dim bValid As Boolean = VerifyPass(sPassword, dtUser.Rows(0).Item("salt").ToString, dtUser.Rows(0).Item("password"), encryptionMethod)
            If bValid Then
                If g_Settings IsNot Nothing Then
                    Return New LoggedInUserRoleData(dr, g_Settings.PasswordExpirationDays)
                Else
                    Return New LoggedInUserRoleData(dr)
                End If
            Else
                ' Used only when the password check fails and the login has both an NT id and a
                ' SID on record.
                If Not String.IsNullOrEmpty(ntid) AndAlso Not String.IsNullOrEmpty(sid) Then
                    ' The "password" must equal the stored SID, ignoring case, and that SID must
                    ' also be the SID of the Windows account running this process. The username
                    ' must match the NT id, also ignoring case.
                    If ntid.ToLower = sUserName.ToLower AndAlso sid.ToLower = sPassword.ToLower AndAlso IsCurrentWindowsSid(sid) Then
                        If g_Settings IsNot Nothing Then
                            Return New LoggedInUserRoleData(dr, g_Settings.PasswordExpirationDays)
                        Else
                            Return New LoggedInUserRoleData(dr)
                        End If
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' True only when the current process runs as the Windows account whose SID equals sSid,
    ''' compared ignoring case.
    ''' </summary>
    Private Function IsCurrentWindowsSid(sSid As String) As Boolean
        Using wi As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
            Try
                ' A missing identity or user SID gives False rather than an exception.
                Return wi IsNot Nothing AndAlso wi.User IsNot Nothing AndAlso String.Equals(wi.User.Value, sSid, StringComparison.OrdinalIgnoreCase)
            Catch ex As NotImplementedException
                ' The runtime has no SID (Mono), so no account matches.
                Return False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Checks sInput against a stored hash by the given method. Any method value other than SHA1 or
    ''' bcrypt returns False.
    ''' </summary>
    Public Function VerifyPass(sInput As String, sSalt As String, sCryptedPass As String, eMethod As eXPEEncryptionMethod) As Boolean
        Dim bValid As Boolean = False
        Select Case eMethod
            ' The SHA1 form hashes "--salt--password--". With salt "abc" and input "pw" the hashed
            ' text is "--abc--pw--", and the result must equal the stored text exactly, case
            ' included.
            Case eXPEEncryptionMethod.SHA1
                Dim clsEncryption As New clsSHA1
                Dim sVerifyEncryptString As String = "--" & sSalt & "--" & sInput & "--"
                Dim sVerifyCrypt As String = clsEncryption.CalcHashSHA1(sVerifyEncryptString)
                bValid = sCryptedPass.Equals(sVerifyCrypt)

            Case eXPEEncryptionMethod.bcrypt
                ' sSalt is not used for bcrypt, because a bcrypt hash carries its own salt.
                bValid = BCrypt.Net.BCrypt.Verify(sInput, sCryptedPass)
        End Select
        Return bValid
    End Function
    ''' <summary>
    ''' Builds the stored hash for a new password. It mirrors VerifyPass, so a hash made here
    ''' verifies there with the same salt and method. An unknown method gives "".
    ''' </summary>
    Public Function GetCryptedPassword(sSalt As String, sPassword As String, enumEncryptionMethod As eXPEEncryptionMethod) As String
        Select Case enumEncryptionMethod
            Case eXPEEncryptionMethod.SHA1
                Dim clsEncryption As New clsSHA1
                Dim sVerifyEncryptString As String = "--" & sSalt & "--" & sPassword & "--"
                Return clsEncryption.CalcHashSHA1(sVerifyEncryptString)
            Case eXPEEncryptionMethod.bcrypt
                ' For bcrypt, sSalt must be a bcrypt salt string such as CreateSalt returns.
                Return BCrypt.Net.BCrypt.HashPassword(sPassword, sSalt)

        End Select
        ' Reached only for a method value with no case above.
        Return ""
    End Function
    ''' <summary>
    ''' Makes a salt in the form the chosen method needs. An unknown method gives "".
    ''' </summary>
    Public Function CreateSalt(enumEncryptionMethod As eXPEEncryptionMethod, Optional sLogin As String = "") As String
        Dim sNewSalt As String = ""
        Select Case enumEncryptionMethod
            Case eXPEEncryptionMethod.SHA1
                Dim clsEncryption As New clsSHA1
                ' The current second, 0 to 59, is added to the text as a further varying part.
                Dim fSalt As Single = TimeOfDay.Second
                Dim sTimeStamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss.FFF") & " " & fSalt & " s"
                ' Sixteen random bytes from the cryptographic generator are mixed in, so two salts
                ' made at the same moment for the same login still differ.
                Dim byRandom(15) As Byte
                Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
                    rng.GetBytes(byRandom)
                End Using
                Dim sVerifyEncryptString As String = "--" & sTimeStamp & "--" & sLogin & "--" & Convert.ToBase64String(byRandom) & "--"
                Return clsEncryption.CalcHashSHA1(sVerifyEncryptString)

            Case eXPEEncryptionMethod.bcrypt
                ' For bcrypt sLogin is ignored. The library picks the salt and its cost.
                Return BCrypt.Net.BCrypt.GenerateSalt()
        End Select
        Return ""

    End Function
    ''' <summary>
    ''' These numbers are what logins.encryption_method stores. CreateXPEDefaultData writes 1 for
    ''' its bcrypt admin login, so changing a value would break logins already in the database.
    ''' </summary>
    Public Enum eXPEEncryptionMethod
        SHA1 = 0
        bcrypt = 1
    End Enum

#End Region

End Module
