' Data migrations numbered 98 to 178 backfill, normalize or convert column values in existing
' tables, and a few rewrite in-memory settings on g_Settings instead of the database. Every
' function shares the signature (conn, trans, ByRef sErr) and returns a Boolean success flag. They
' handle connections in three ways. Some ignore the passed conn and trans, open their own SQLite
' connection and transaction, and commit only when rows changed. Some run statements on the
' caller's conn and trans. Others pass Nothing and keep SQL error text in a local string that is
' not returned. Most call CreateTableIfNecessary on a table before updating it.
Imports System.Data.Common
Imports System.IO.Compression
Imports Ralvaria.DatabaseSync
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Encryption
Imports Ralvaria.Models
Imports Ralvaria.RFID
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging

Partial Module modDatabaseXPE

    ''' <summary>
    ''' Copies current_zone_timestamp into last_seen_timestamp for users that have none. The result
    ''' is True whether the update committed, changed nothing or rolled back.
    ''' </summary>
    Private Function RunMigration98(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 98")
        Try

            ' conn and trans are ByVal, so reassigning them replaces only the local references.
            ' The caller's objects are left as they were, and the Finally block disposes only this
            ' new connection.
            conn = NewDBConnection(g_sConn, modDatabase.DB_TYPES.SQLITE)
            conn.Open()
            trans = conn.BeginTransaction


            CreateTableIfNecessary("users", sErr, conn, trans)

            Dim sSQL As String = "UPDATE users SET last_seen_timestamp = current_zone_timestamp WHERE last_seen_timestamp IS NULL"

            Dim iRows As Integer = ExecuteNonQuery(sSQL, sErr, conn, trans)
            ' When zero rows match, the transaction is never committed and is simply disposed in
            ' Finally, which leaves the table as it was.
            If iRows > 0 Then
                trans.Commit()
            End If


        Catch ex As Exception
            trans.Rollback()
        Finally

            ' Finally runs on both success and failure, disposing the transaction before the
            ' connection that owns it.
            If Not trans Is Nothing Then
                trans.Dispose()
                trans = Nothing
            End If
            If Not conn Is Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Converts the seconds_between_logs entry in other_settings of live handheld readers into
    ''' tag_collection_interval_ms, in milliseconds. Rows are updated inside one transaction that
    ''' commits only if at least one row changed.
    ''' </summary>
    Private Function RunMigration103(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 103")
        Dim iRecordsChanged As Integer = 0
        Try

            conn = NewDBConnection(g_sConn, modDatabase.DB_TYPES.SQLITE)
            conn.Open()
            trans = conn.BeginTransaction


            CreateTableIfNecessary("rfid_readers", sErr, conn, trans)

            Dim dtRdrs As DataTable = GetDataTableBySQL("SELECT id, other_settings, rfid_reader_type_id FROM rfid_readers WHERE deleted_at IS NULL", conn, trans, sErr)
            If dtRdrs IsNot Nothing Then
                For Each dr As DataRow In dtRdrs.Rows
                    ' Only HANDHELD_CAEN and HANDHELD_IOTAG readers are converted; readers of any
                    ' other type keep their current interval.
                    If NullToInteger(dr("rfid_reader_type_id"), -1) = Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.HANDHELD_CAEN Or NullToInteger(dr("rfid_reader_type_id"), -1) = Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.HANDHELD_IOTAG Then
                        Dim sSeconds As String = Ralvaria.RFID.modRFIDHelpers.GetSettingsFromOtherSetting(NullToString(dr("other_settings"), ""), "seconds_between_logs", "")
                        Dim iSeconds As Integer = -1
                        If Not String.IsNullOrEmpty(sSeconds) Then
                            ' TryParse writes 0 when parsing fails, so a non-numeric value becomes
                            ' 0 ms rather than the 5000 default. Only an empty or missing value
                            ' keeps the -1 sentinel.
                            Integer.TryParse(sSeconds, iSeconds)
                        End If
                        If NullToInteger(dr("rfid_reader_type_id"), -1) = Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.HANDHELD_CAEN Or NullToInteger(dr("rfid_reader_type_id"), -1) = Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.HANDHELD_IOTAG Then
                            ' Worked values: "3" becomes 3000 ms, and a missing setting gives -1 *
                            ' 1000 = -1000, which the next check turns into 5000.
                            iSeconds *= 1000
                        End If

                        ' A negative setting such as "-2" (-2000 ms) also falls back to 5000 ms.
                        If iSeconds < 0 Then iSeconds = 5000
                        Dim sColNames As New List(Of String)
                        Dim oVals As New List(Of Object)
                        Dim iChanged As Integer = 0

                        ' Each column name is added just before its value, so the two lists stay
                        ' in matching order for UpdateRecord.
                        Const msTagCollectionInterval = "tag_collection_interval_ms"
                        sColNames.Add(msTagCollectionInterval)
                        oVals.Add(iSeconds)
                        Const msUpdatedAt = "updated_at"
                        sColNames.Add(msUpdatedAt)
                        oVals.Add(UtcNowForDBInsert)

                        ' iChanged receives the count for this single reader and is added to the
                        ' running total that decides the commit.
                        UpdateRecord(sColNames, oVals, "rfid_readers", modDatabase.g_sConn, "WHERE id = " & NullToInteger(dr("id"), -1), iChanged, conn, trans, sErr)
                        iRecordsChanged += iChanged
                    End If
                Next
            End If

            If iRecordsChanged > 0 Then
                trans.Commit()
            End If


        Catch ex As Exception
            trans.Rollback()
            ' The exception text is shown to the user, yet the function still returns True after
            ' the rollback.
            MsgBox(ex.Message)
        Finally

            If Not trans Is Nothing Then
                trans.Dispose()
                trans = Nothing
            End If
            If Not conn Is Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Stamps zone_updated_at on soft-deleted users, meaning rows with a deleted_at value. The
    ''' statement runs without the caller's connection, its error text is discarded, and the result
    ''' is True.
    ''' </summary>
    Private Function RunMigration108(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim sSQL As String = "UPDATE users set zone_updated_at=NOW() where deleted_at IS NOT NULL"
        Dim sErr2 As String = ""
        ExecuteNonQuery(sSQL, sErr2, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Turns on show_search_users and update_lists_on_double_click for every reader profile, then
    ''' touches updated_at on users flagged as visitors. Both statements run without the caller's
    ''' connection.
    ''' </summary>
    Private Function RunMigration109(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        CreateTableIfNecessary("reader_profiles", "")
        Dim sSQL As String = "UPDATE reader_profiles set show_search_users =1,  update_lists_on_double_click=1, updated_at=NOW()"
        Dim sErr2 As String = ""
        ExecuteNonQuery(sSQL, sErr2, Nothing)
        ' The two string variables swap roles here. sErr2 now carries the second statement, and
        ' sSQL, cleared first, receives its error text.
        sErr2 = "UPDATE users set updated_at=NOW() WHERE is_visitor IS NOT NULL and is_visitor <> 0"
        sSQL = ""
        ExecuteNonQuery(sErr2, sSQL, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Sets fingerprints.finger to the part of external_id after its first underscore. For example,
    ''' "123_4" has instr 4, so substr from position 5 gives "4". With no underscore instr is 0,
    ''' substr starts at 1, and the whole external_id is copied.
    ''' </summary>
    Private Function RunMigration115(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = True
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 115")
        Try
            Const msFingerprints = "fingerprints"
            CreateTableIfNecessary(msFingerprints, "")
            ' The inner query is correlated on fp2.id = fingerprints.id, so each row takes its
            ' value from its own external_id.
            Dim sSQL As String = "UPDATE FINGERPRINTS set  finger=(SELECT  substr(external_id, pos+1) " &
          "      FROM  (SELECT *," &
          "        instr(external_id,'_') AS pos" &
          "   FROM fingerprints as fp2 where fp2.id=fingerprints.id LIMIT 1) " &
          ")"
            Dim sErr2 As String = ""
            ' SQL errors go to sErr2 and are not reported. bSuccess turns False only if one of
            ' these calls throws.
            ExecuteNonQuery(sSQL, sErr2, Nothing)
        Catch ex As Exception
            bSuccess = False
        End Try

        Return bSuccess
    End Function
    ''' <summary>
    ''' Marks pictures whose tiny column equals one fixed binary literal as needing thumbnails, then
    ''' regenerates thumbnails. The result is True whatever either step does.
    ''' </summary>
    Private Function RunMigration117(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 117. This updates pictures and can take a while.")
        ' X'...' is an SQL blob literal, so the match is an exact byte-for-byte comparison of the
        ' whole tiny value.
        Dim sSQL As String = "update pictures set updated_at=NOW(), thumbnails_created=0 where tiny = X'FFD8FFE000104A46494600010101006000600000FFDB00430007050506050407060506080707080A110B0A09090A150F100C1118151A19181518171B1E27211B1D251D1718222E222528292B2C2B1A202F332F2A32272A2B2AFFDB0043010708080A090A140B0B142A1C181C2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2A2AFFC00011080032003203012200021101031101FFC4001F0000010501010101010100000000000000000102030405060708090A0BFFC400B5100002010303020403050504040000017D01020300041105122131410613516107227114328191A1082342B1C11552D1F02433627282090A161718191A25262728292A3435363738393A434445464748494A535455565758595A636465666768696A737475767778797A838485868788898A92939495969798999AA2A3A4A5A6A7A8A9AAB2B3B4B5B6B7B8B9BAC2C3C4C5C6C7C8C9CAD2D3D4D5D6D7D8D9DAE1E2E3E4E5E6E7E8E9EAF1F2F3F4F5F6F7F8F9FAFFC4001F0100030101010101010101010000000000000102030405060708090A0BFFC400B51100020102040403040705040400010277000102031104052131061241510761711322328108144291A1B1C109233352F0156272D10A162434E125F11718191A262728292A35363738393A434445464748494A535455565758595A636465666768696A737475767778797A82838485868788898A92939495969798999AA2A3A4A5A6A7A8A9AAB2B3B4B5B6B7B8B9BAC2C3C4C5C6C7C8C9CAD2D3D4D5D6D7D8D9DAE2E3E4E5E6E7E8E9EAF2F3F4F5F6F7F8F9FAFFDA000C03010002110311003F00F9B68A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A0028A28A00FFFD9'"
        Dim sErr2 As String = ""
        ExecuteNonQuery(sSQL, sErr2, Nothing)
        sErr2 = ""
        Dim conn2 As DbConnection = Nothing
        Dim trans2 As DbTransaction = Nothing
        ' Separate local connection and transaction variables are passed, so the method's own conn
        ' and trans parameters are not handed to the thumbnail conversion.
        ConvertPicturesToThumbnails(sErr2,
                                    Nothing,
                                    conn2, trans2, 50, 200, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Overwrites the RFID tuning and grid display settings on every reader_profiles row, because
    ''' there is no WHERE clause. Customized values are replaced, unlike the NULL-only backfills
    ''' elsewhere in this module.
    ''' </summary>
    Private Function RunMigration121(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 121. ")
        CreateTableIfNecessary("reader_profiles", sErr)

        Dim sSQL As String = "update reader_profiles set rfid_download_interval=5, rfid_trend_interval_timeout=4000, rfid_trend_percentage_threshold=75, rfid_evaluation_interval=1830, rfid_trend_threshold_min_scans=50, rfid_smoothing_coefficient=.75, rfid_number_of_null_values_to_average_scans=2, rfid_number_of_trailing_null_values_to_cut=1, rfid_require_activity_from_both_entry_and_exit=1, rfid_debug_rfid=0, image_row_height=65,grid_row_height=25, max_users_on_grid=250, auto_exit_after_not_seen=120, minimum_seconds_between_activities=60"
        Dim sErr2 As String = ""
        ' A negative row count counts as failure, the same test migration 172 applies to -1. The
        ' SQL error text stays in sErr2 and does not reach the caller's sErr.
        Return ExecuteNonQuery(sSQL, sErr2, Nothing, Nothing) >= 0

    End Function

    ''' <summary>
    ''' Gives server_logs rows with no source the value -1, using the caller's connection and
    ''' transaction. Errors land in sErr, but the result is True.
    ''' </summary>
    Private Function RunMigration132(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 132 ")

        CreateTableIfNecessary("server_logs", sErr, conn, trans)
        ' Square brackets quote the source identifier, a quoting style SQLite accepts.
        Dim sSQL As String = "UPDATE server_logs set [source]=-1 WHERE source IS NULL"
        ExecuteNonQuery(sSQL, sErr, conn, trans)

        Return True

    End Function

    ''' <summary>
    ''' Replaces NULL external_id_field values with an empty string. The result is True regardless
    ''' of the statement's outcome.
    ''' </summary>
    Private Function RunMigration135(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        Dim bSuccess As Boolean = True
        CreateTableIfNecessary("startup_import_tables", sErr)
        Dim sSQL As String = "UPDATE startup_import_tables set external_id_field='' WHERE external_id_field IS NULL"
        Dim sErr2 As String = ""
        ExecuteNonQuery(sSQL, sErr2, Nothing, Nothing)
        Return bSuccess

    End Function

    ''' <summary>
    ''' Sets uses_default_facility_code to 0 where it is NULL. Unlike most migrations here it makes
    ''' no CreateTableIfNecessary call first.
    ''' </summary>
    Private Function RunMigration136(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        Dim sSQL As String = "update badge_types set uses_default_facility_code=0 where uses_default_facility_code IS NULL"
        Dim sErr2 As String = ""
        ExecuteNonQuery(sSQL, sErr2, Nothing, Nothing)
        Return True

    End Function

    ''' <summary>
    ''' Loads nc_udf1 through nc_udf6 from the settings table into g_Settings as trimmed
    ''' string-typed UDFs. A missing row leaves that slot as it was. Nothing is written back to the
    ''' database here. It fails only when the query returns Nothing, and then prefixes sErr.
    ''' </summary>
    Private Function RunMigration152(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = True
        Dim dt As DataTable = GetDataTableBySQL("SELECT name, value FROM settings WHERE name IN('nc_udf1', 'nc_udf2', 'nc_udf3', 'nc_udf4', 'nc_udf5', 'nc_udf6')", conn, trans, sErr)
        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    If NullToString(dr("name"), "") = "nc_udf1" Then
                        g_Settings.NCUDF1 = New UDFWithType(NullToString(dr("value"), "").Trim, UDFWithType.UDF_TYPES.STRING)
                    ElseIf NullToString(dr("name"), "") = "nc_udf2" Then
                        g_Settings.NCUDF2 = New UDFWithType(NullToString(dr("value"), "").Trim, UDFWithType.UDF_TYPES.STRING)
                    ElseIf NullToString(dr("name"), "") = "nc_udf3" Then
                        g_Settings.NCUDF3 = New UDFWithType(NullToString(dr("value"), "").Trim, UDFWithType.UDF_TYPES.STRING)
                    ElseIf NullToString(dr("name"), "") = "nc_udf4" Then
                        g_Settings.NCUDF4 = New UDFWithType(NullToString(dr("value"), "").Trim, UDFWithType.UDF_TYPES.STRING)
                    ElseIf NullToString(dr("name"), "") = "nc_udf5" Then
                        g_Settings.NCUDF5 = New UDFWithType(NullToString(dr("value"), "").Trim, UDFWithType.UDF_TYPES.STRING)
                    ElseIf NullToString(dr("name"), "") = "nc_udf6" Then
                        g_Settings.NCUDF6 = New UDFWithType(NullToString(dr("value"), "").Trim, UDFWithType.UDF_TYPES.STRING)
                    End If
                Next
            End If
        Else
            bSuccess = False
            sErr = "Failed to get old User defined fields.  Migration Failed: " & sErr
        End If
        ' These lines run even when the query failed, so slots 7 to 10 are reset to empty string
        ' UDFs in every case.
        g_Settings.NCUDF7 = New UDFWithType("", UDFWithType.UDF_TYPES.STRING)
        g_Settings.NCUDF8 = New UDFWithType("", UDFWithType.UDF_TYPES.STRING)
        g_Settings.NCUDF9 = New UDFWithType("", UDFWithType.UDF_TYPES.STRING)
        g_Settings.NCUDF10 = New UDFWithType("", UDFWithType.UDF_TYPES.STRING)

        Return bSuccess
    End Function

    ''' <summary>
    ''' Derives single_tag_mode for each reader. Handheld CAEN and IOTAG readers get 1, and other
    ''' readers get the inverse of collect_all_tag_scans. The SELECT runs before
    ''' CreateTableIfNecessary, and the updates run without the caller's transaction. The result is
    ''' True.
    ''' </summary>
    Private Function RunMigration161(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = True
        Dim dt As DataTable = GetDataTableBySQL("SELECT id, collect_all_tag_scans, rfid_reader_type_id FROM rfid_readers", conn, trans, sErr)
        If dt IsNot Nothing Then
            CreateTableIfNecessary("rfid_readers", sErr, conn, trans)
            For Each dr As DataRow In dt.Rows
                Dim sSQL As String
                If NullToInteger(dr("rfid_reader_type_id"), -1) = Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.HANDHELD_IOTAG Or NullToInteger(dr("rfid_reader_type_id"), -1) = Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.HANDHELD_CAEN Then
                    sSQL = "UPDATE rfid_readers SET single_tag_mode=1 WHERE id=" & NullToInteger(dr("id"), -1)
                    ExecuteNonQuery(sSQL, "")

                Else 'All other readers use the opposite.
                    ' IIf returns an Object that concatenates as its number: collect_all_tag_scans
                    ' read as True gives "single_tag_mode=0", and anything read as False gives 1.
                    sSQL = "UPDATE rfid_readers SET single_tag_mode=" & IIf(NullToBoolean(dr("collect_all_tag_scans")), 0, 1) & " WHERE id=" & NullToInteger(dr("id"), -1)
                    ExecuteNonQuery(sSQL, "")
                End If
            Next
        End If

        Return bSuccess

    End Function

    ''' <summary>
    ''' Only an unset pagination of 0 becomes 100. Any value already chosen is kept, and no database
    ''' work is done.
    ''' </summary>
    Private Function RunMigration164(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        If g_Settings IsNot Nothing Then
            'Set up the default grid pagination to reflect the previous behavior which is prior to ID 164.
            If g_Settings.iPagination = 0 Then
                g_Settings.iPagination = 100
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Remaps the data manager log level: -1 to 0, 0 to 1, 1 to 4, 2 to 8, 3 to 16, with other
    ''' values left alone. The ElseIf chain applies exactly one step. With separate If blocks, -1
    ''' would cascade 0, 1, 4 in one pass.
    ''' </summary>
    Private Function RunMigration165(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        If g_Settings IsNot Nothing Then
            If g_Settings.LogLevelDataManager = -1 Then
                g_Settings.LogLevelDataManager = 0
            ElseIf g_Settings.LogLevelDataManager = 0 Then
                g_Settings.LogLevelDataManager = 1
            ElseIf g_Settings.LogLevelDataManager = 1 Then
                g_Settings.LogLevelDataManager = 4
            ElseIf g_Settings.LogLevelDataManager = 2 Then
                g_Settings.LogLevelDataManager = 8
            ElseIf g_Settings.LogLevelDataManager = 3 Then
                g_Settings.LogLevelDataManager = 16

            End If

        End If
        Return True
    End Function
    ''' <summary>
    ''' Grants permissions downward in three ordered steps: admins get everything, non-admin editors
    ''' get view and below, and non-admin viewers who cannot edit get entry/exit and guard login.
    ''' Each statement shares sErr, so a later error overwrites an earlier one. The result is True.
    ''' </summary>
    Private Function RunMigration169(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        Dim bSuccess As Boolean = True

        Dim sSQL As String = "UPDATE roles SET can_edit_records=1,can_view_records=1,can_enter_exit_users=1, can_login_guard_app=1 WHERE is_admin = 1"
        ExecuteNonQuery(sSQL, sErr, conn, trans)

        sSQL = "UPDATE roles SET can_view_records=1,can_enter_exit_users=1, can_login_guard_app=1 WHERE can_edit_records=1 AND is_admin=0"
        ExecuteNonQuery(sSQL, sErr, conn, trans)

        sSQL = "UPDATE roles SET can_enter_exit_users=1, can_login_guard_app=1 WHERE can_view_records=1 AND is_admin=0 AND can_edit_records=0"
        ExecuteNonQuery(sSQL, sErr, conn, trans)

        Return bSuccess

    End Function

    ''' <summary>
    ''' Copies each role's can_login into can_login_handheld with parameterized updates. Any failure
    ''' is logged to the database log before returning.
    ''' </summary>
    Private Function RunMigration172(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        Dim bSuccess As Boolean = True

        Try

            ' Roles are read before CreateTableIfNecessary, so the snapshot still holds can_login
            ' for the copy. Returning here bypasses the logging after the Try block.
            Dim dtRoles = GetDataTableBySQL("SELECT * FROM roles", conn, trans, sErr)
            If dtRoles Is Nothing Then
                Return False
            End If

            bSuccess = CreateTableIfNecessary("roles", sErr, conn, trans)
            If Not bSuccess Then
                ' Jumps past the copy loop to the label at the end of the Try. Since bSuccess is
                ' False, the failure is then logged.
                GoTo CONSUME_AGAIN
            End If
            If bSuccess Then
                If dtRoles IsNot Nothing Then
                    ' When roles has no can_login column there is nothing to copy, and the
                    ' migration succeeds without updates.
                    If dtRoles.Columns.Contains("can_login") Then
                        For Each drRole As DataRow In dtRoles.Rows
                            Dim Params As New List(Of DbParameter)
                            Params.Add(NewDbParameter("can_login_handheld", DbType.Boolean, drRole("can_login")))
                            Params.Add(NewDbParameter("id", DbType.Int32, drRole("id")))
                            Dim sSQL As String = "UPDATE roles SET updated_at=NOW(), can_login_handheld = @can_login_handheld WHERE id = @id"
                            ' A -1 result marks the migration failed, but the loop continues so
                            ' the remaining roles are still updated.
                            If ExecuteNonQuery(sSQL, Params, sErr, conn, trans) = -1 Then
                                bSuccess = False
                            End If
                        Next
                    End If

                End If

            End If
CONSUME_AGAIN:

        Catch ex As Exception
            ' The exception message replaces any error text gathered earlier in sErr.
            sErr = "Failed to run migration 172: " & ex.Message
            bSuccess = False
        End Try
        If Not bSuccess Then
            DatabaseLogger.AddToDatabaseLog(sErr, LOG_TYPE.ERR, LOG_SOURCE.XPRESSENTRY)
        End If

        Return bSuccess

    End Function

    ''' <summary>
    ''' Fills role defaults only where values are missing: startup_page 4 when it is -1 or NULL,
    ''' plus semicolon-separated enabled_pages and activity_columns lists when empty or NULL. Roles
    ''' that already have values keep them.
    ''' </summary>
    Private Function RunMigration175(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        Dim bSuccess As Boolean = True

        Try
            ' "Roles" differs in case from "roles" in the statements, and SQLite treats table
            ' names case-insensitively.
            CreateTableIfNecessary("Roles", sErr, conn, trans)
            Dim sSQL As String = "UPDATE roles SET startup_page=4 WHERE startup_page = -1 OR startup_page is NULL"
            ExecuteNonQuery(sSQL, sErr, conn, trans)
            sSQL = "UPDATE roles SET enabled_pages='2;0;10;1;5;9;3;80;11;4' WHERE enabled_pages = '' OR enabled_pages is null"
            ExecuteNonQuery(sSQL, sErr, conn, trans)
            sSQL = "UPDATE roles SET activity_columns='company;door_name;timestamp;access_granted;name;reader_name;badge_no;zone_name' WHERE activity_columns = '' OR activity_columns is null"
            ExecuteNonQuery(sSQL, sErr, conn, trans)
        Catch ex As Exception
            ' Only an exception clears bSuccess. SQL errors reported through sErr by
            ' ExecuteNonQuery still leave the result True.
            bSuccess = False
            sErr = GetExceptionText(ex)

        End Try


        Return bSuccess

    End Function

    ''' <summary>
    ''' Grants can_set_badge_status to every admin or editor role. The update runs without the
    ''' caller's connection, its error text is discarded, and the result is True.
    ''' </summary>
    Private Function RunMigration178(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        Dim bSuccess As Boolean = True
        Dim sSQL As String = "UPDATE roles SET can_set_badge_status=1 WHERE is_admin = 1 OR can_edit_records = 1"
        Dim sErr2 As String = ""
        ExecuteNonQuery(sSQL, sErr2, Nothing, Nothing)
        Return bSuccess

    End Function

End Module
