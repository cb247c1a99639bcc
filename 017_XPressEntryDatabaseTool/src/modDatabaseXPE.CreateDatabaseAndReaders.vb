' Checks whether the current login may change the schema, builds or upgrades the schema and its
' indexes, views and default rows, and looks up or registers reader rows by GUID.
' CreateDatabaseTables drives the upgrade in a fixed order: optional name check, statement
' preparation, loading g_Settings (creating the settings table and retrying if the first load
' throws), migration, and then on one opened connection the trigger drops, per-table creation,
' indexes, the badge_activity_collater view, default data and trigger re-creation. The work shares
' module-level state: g_iConnType selects engine-specific SQL, g_sConn supplies the connection
' string, g_htTableCreateStatements lists the tables, and g_bMigrationCancelled can stop the loops
' between items. The two FindOrCreate functions use the same lookup, insert and re-read sequence
' and differ only in where the GUID and the default name come from.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports Ralvaria.DatabaseSync
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models.modQueries
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Utilities.Database
Imports Ralvaria.Utilities

Partial Module modDatabaseXPE

    ''' <summary>
    ''' Returns 1 for SQLite or a db_owner member, 0 for a db_ddladmin member and -1 otherwise, with
    ''' sErr describing the outcome. The roles are tried in that order, so a user in both roles gets
    ''' 1.
    ''' </summary>
    Public Function CurrentUserIsDBOwner(ByRef sErr As String) As Int32
        If g_iConnType = DB_TYPES.SQLITE Then
            sErr = "SQLite Database. Check Passes"
            Return 1
        ElseIf g_iConnType = DB_TYPES.MSSQL Then
            ' Only the MSSQL branch opens a cDb, because IS_ROLEMEMBER is a SQL Server function.
            Dim clsDb As New cDb(g_sConn, cDb.GetDbConnNameType(g_iConnType))
            Const QUERY_STRING = "SELECT IS_ROLEMEMBER('db_owner')"
            ' IS_ROLEMEMBER gives 1 only for a member, so 0 or any failed query falls through to
            ' the next role check.
            Dim iValue As Int32 = clsDb.ExecuteScalarQuery(QUERY_STRING, "", Nothing, Nothing, sErr)
            If iValue = 1 Then
                sErr = "Current User Is db_owner"
                Return 1
            End If

            'try diff role
            Const QUERY_STRING_2 = "SELECT IS_ROLEMEMBER('db_ddladmin')"
            ' The same sErr is reused, so a failure text from this query stays in it for the
            ' message below.
            iValue = clsDb.ExecuteScalarQuery(QUERY_STRING_2, "", Nothing, Nothing, sErr)
            If iValue = 1 Then
                sErr = "Current User Is db_ddladmin"
                Return 0
            End If

            ' Prefixes whatever the scalar queries left in sErr, keeping the query error text
            ' visible when neither role check returned 1.
            sErr = "Current User not able to modify table Schema. " & sErr
            Return -1
        Else
            ' Any other engine, such as MySQL, is rejected here, even though CreateDatabaseTables
            ' handles MySQL.
            sErr = "Unknown DB Type"
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns True only if every stage succeeds. On failure sErr holds the stage's message and
    ''' DBVersion in settings is rolled back as described at the end. bCheckDBName = False skips the
    ''' database-name guard.
    ''' </summary>
    Public Function CreateDatabaseTables(ByRef sErr As String, usd As UpdateSplashStatusDelegate,
                                         Optional bCheckDBName As Boolean = True) As Boolean

        If usd IsNot Nothing Then
            ' Stored in a module-level field so UpdateSplashStatus calls here and in helpers
            ' report to the caller; passing Nothing keeps the callback already set.
            modDatabaseUpdateSplashStatusCallback = usd
        End If

        ' The three versions start at -1, meaning not read yet; the block after the Try uses them
        ' to decide which version to write back.
        Dim iDBVersion As Int32 = -1
        Dim iDBBackupVersion = -1
        Dim iMaxDBVersion = -1
        Dim Conn As DbConnection = Nothing
        Dim Trans As DbTransaction = Nothing
        Dim bSuccess As Boolean = True

        ' Decides whether the table, index, view and trigger work runs at all; without it only
        ' migration and the version write happen.
        Dim bRunTableScripts As Boolean = False

        Try

            If bCheckDBName Then
                ' A failed name check returns at once. Finally still runs, but Conn is Nothing,
                ' and the version write below is skipped.
                If CheckDBNameContainsXPressEntry() = False Then
                    sErr = "Database Name does Not contain XPressEntry"
                    Return False
                End If
            End If

            ' Runs before any CreateTableIfNecessary call, including the settings table creation
            ' below.
            CreateTableStatementsSQLite()

            Dim clsDb As New cDb(g_sConn, cDb.GetDbConnNameType(g_iConnType))

            ' The first load can throw when the settings table is absent; the exception is
            ' swallowed so the creation and retry below can run.
            If g_Settings Is Nothing Then
                Try
                    g_Settings = New cProgramSettings(clsDb)
                Catch ex As Exception
                    sErr = "Error Creating Settings"
                End Try
            End If

            'If the settings table was missing then add it
            If g_Settings Is Nothing Then
                ' Creates only the settings table, with no connection passed, and then retries the
                ' load once with the same cDb.
                CreateTableIfNecessary("settings", sErr)
                Try
                    g_Settings = New cProgramSettings(clsDb)
                Catch ex As Exception
                    sErr = "Error Creating Settings. " & ex.Message
                End Try
            End If

            ' If both attempts failed, bSuccess stays False and every later stage is skipped, but
            ' sErr keeps both messages.
            If g_Settings Is Nothing Then
                sErr = "Settings object Creation failed during CreateDatabaseTables. " & sErr
                bSuccess = False
            End If

            bRunTableScripts = False
            If bSuccess Then
                ' The stored version before migration; it is also the fallback written back on
                ' failure when no backup version exists.
                iDBVersion = g_Settings.DBVersion
                iMaxDBVersion = GetMaxDBVersion()

                Dim iDBVersionAfterMigration As Int32 = 0
                UpdateSplashStatus("Migrating from " & iDBVersion & " to " & iMaxDBVersion)
                ' The return value says whether the table scripts should run.
                ' iDBVersionAfterMigration receives the version reached and iDBBackupVersion the
                ' version to restore on failure.
                bRunTableScripts = MigrateDatabaseIfNeeded(iDBVersionAfterMigration, iDBBackupVersion, sErr)

                ' The global flag forces the table scripts even when migration reports none are
                ' needed.
                If g_bRunCreateTableStatements Then
                    bRunTableScripts = True
                End If

                ' Example: with max 40, a migration that stops at 38 fails here with "Stuck at
                ' 38", and the table scripts are skipped because bSuccess is False.
                If iDBVersionAfterMigration < iMaxDBVersion Then
                    sErr = "Failure migrating database. Stuck at " & iDBVersionAfterMigration & vbCrLf & sErr
                    bSuccess = False
                End If
            End If

            If bSuccess Then
                ' A single connection serves all the table, index, view and default-data work
                ' below, and Trans is passed to each step alongside it.
                Conn = NewDBConnection(g_sConn)
                Conn.Open()

                If bRunTableScripts Then

                    ' Triggers are dropped before tables are recreated so the table changes are
                    ' not blocked by them; the pictures and external users triggers are recreated
                    ' at the end only on success.
                    OccupancyTriggersDrop(clsDb, Conn, Trans, sErr)
                    PicturesTriggersDrop(Conn, Trans, sErr)
                    ExternalUsersTriggersDrop(Conn, Trans, sErr)

                    For Each sTableName As String In g_htTableCreateStatements.Keys
                        ' Cancellation is checked before each table, so a cancel stops between
                        ' tables, never partway through one.
                        If g_bMigrationCancelled Then
                            sErr = "Migration Cancelled before " & sTableName
                            bSuccess = False
                            Exit For
                        End If
                        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_1033_Updating_Table_") & sTableName)
                        ' The first table that fails stops the loop and skips all index, view and
                        ' default-data work.
                        If CreateTableIfNecessary(CStr(sTableName), sErr, Conn, Trans) = False Then
                            bSuccess = False
                            Exit For
                        End If
                    Next

                    If bSuccess Then
                        'create the standard indexes for all tables with created_at 
                        For Each sTableName As String In g_htTableCreateStatements.Keys
                            ' The test is a substring search on the CREATE text, so any column
                            ' whose name merely contains "external_id" also qualifies the table.
                            ' startup_import_tables is excluded from this index.
                            If CBool(g_htTableCreateStatements(sTableName).Contains("external_id")) _
                                AndAlso sTableName <> "startup_import_tables" Then
                                DBIndexAddStandard("", CStr(sTableName), "external_id", "")
                            End If
                            ' updated_at and deleted_at indexes are skipped for badge_activities,
                            ' server_logs and settings even when those columns exist.
                            If CBool(g_htTableCreateStatements(sTableName).Contains("updated_at")) _
                                AndAlso sTableName <> "badge_activities" _
                                AndAlso sTableName <> "server_logs" _
                                AndAlso sTableName <> "settings" Then
                                DBIndexAddStandard("", CStr(sTableName), "updated_at", "")
                            End If
                            If CBool(g_htTableCreateStatements(sTableName).Contains("deleted_at")) _
                                AndAlso sTableName <> "badge_activities" _
                                AndAlso sTableName <> "server_logs" _
                                AndAlso sTableName <> "settings" Then
                                DBIndexAddStandard("", CStr(sTableName), "deleted_at", "")
                            End If
                        Next

                        'more indexes
                        DBIndexAddStandard("", "alerts", "timestamp", "")
                        ' An empty first argument leaves naming to DBIndexAddStandard and a
                        ' non-empty one names the index. Comma-separated columns form composite
                        ' indexes. These calls take no connection; the connection is used in the
                        ' g_lstTablesIndexes loop below, where RunCreateIndex runs against Conn.
                        DBIndexAddStandard("", "alerts", "name", "")

                        DBIndexAddStandard("", "verify_activities", "user_id", "")
                        DBIndexAddStandard("", "verify_activities", "processed", "")

                        DBIndexAddStandard("", "badge_activities", "user_id", "")
                        DBIndexAddStandard("", "badge_activities", "timestamp", "")
                        DBIndexAddStandard("", "badge_activities", "user_id,timestamp", "")
                        ' A named composite index over eight badge_activities columns, listed in
                        ' this order.
                        DBIndexAddStandard("badge_activities_unique", "badge_activities", "zone_end_id,zone_start_id,user_id,timestamp,badge_id,door_id,reader_id,entry_granted", "")

                        DBIndexAddStandard("muster_activities_user_id", "muster_activities", "user_id,id", "")
                        DBIndexAddStandard("", "muster_activities", "processed", "")

                        DBIndexAddStandard("", "pictures", "employee_no", "")
                        DBIndexAddStandard("pictures_user_id", "pictures", "user_id, id", "")

                        DBIndexAddStandard("", "server_logs", "source", "")
                        DBIndexAddStandard("", "server_logs", "type", "")
                        DBIndexAddStandard("", "server_logs", "created_at", "")
                        DBIndexAddStandard("", "server_logs", "acknowledged", "")

                        DBIndexAddStandard("", "badges", "user_id", "")
                        DBIndexAddStandard("", "badges", "badge_no", "")

                        DBIndexAddStandard("", "groups_users", "user_id", "")
                        DBIndexAddStandard("", "groups_users", "group_id", "")
                        DBIndexAddStandard("", "groups_users", "external_data", "")
                        DBIndexAddStandard("", "groups_users", "external_data_2", "")

                        DBIndexAddStandard("", "groups_zones", "group_id,zone_id", "")
                        DBIndexAddStandard("groups_readers_both", "groups_readers", "group_id,reader_id", "")

                        DBIndexAddStandard("", "groups_zones", "group_id,zone_id", "")
                        DBIndexAddStandard("", "users_zones", "user_id", "")
                        DBIndexAddStandard("", "users_zones", "zone_id", "")

                        DBIndexAddStandard("", "readers", "profile_id", "")

                        DBIndexAddStandard("", "users", "employee_no", "")
                        DBIndexAddStandard("", "users", "last_name", "")
                        DBIndexAddStandard("", "users", "first_name", "")
                        DBIndexAddStandard("", "users", "mi", "")

                        ' This is the only call that passes the fifth argument.
                        DBIndexAddStandard("", "user_occupancy", "id", "", True)
                        DBIndexAddStandard("user_occupancy_current_zone_deleted_at", "user_occupancy", "deleted_at,current_zone_id", "")

                        DBIndexAddStandard("udfs_value", "users_udfs", "value", "")
                        DBIndexAddStandard("udf_ids", "users_udfs", "user_id,udf_id", "")

                        DBIndexAddStandard("logins_ntids_ntid_sid", "logins_ntids", "ntid, sid", "")

                        DBIndexAddStandard("activity_attachments_joins", "activity_attachments", "activity_type,activity_id", "")
                        ' These calls leave out the optional fourth argument that the earlier
                        ' calls pass as "".
                        DBIndexAddStandard("activity_attachments_activity_id", "activity_attachments", "activity_id")
                        DBIndexAddStandard("activity_attachments_activity_type", "activity_attachments", "activity_type")

                        DBIndexAddStandard("", "event_activities", "event_id")
                        DBIndexAddStandard("", "event_activities", "user_id")
                        DBIndexAddStandard("event_activities_both", "event_activities", "event_id,user_id")

                        DBIndexAddStandard("", "activities_for_data_managers", "dm_guid,processed")

                        DBIndexAddStandard("", "user_access_count", "user_id")
                        DBIndexAddStandard("", "logins", "user_id")

                        DBIndexAddStandard("", "reader_locations", "reader_id")

                        Dim l_aColsForBetterIndex() As String = {"id", "event_id", "reader_id", "zone_id", "badge_no", "badge_id",
                                                        "valid", "invalid_reason", "user_id", "user_name", "timestamp", "deleted_at"}

                        'migrate to new indexes?
                        For Each dbi As DBIndexInfo In modDatabase.g_lstTablesIndexes
                            ' Same cancel check as the table loop, made before each index, so a
                            ' cancel stops between indexes.
                            If g_bMigrationCancelled Then
                                sErr = "Migration Cancelled before Index " & dbi.Name
                                bSuccess = False
                                Exit For
                            End If
                            UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_1113_Adding_Index_") & dbi.Name)
                            ' The first failing index stops the loop, and the view is then
                            ' skipped, but default data is still inserted.
                            If modDatabase.RunCreateIndex(dbi, Conn, Trans, sErr) = False Then
                                bSuccess = False
                                Exit For
                            End If
                        Next

                        If bSuccess Then
                            ' Stays empty for MSSQL, so for that engine no view is created or
                            ' compared.
                            Dim sGenerateBadgeActivityView As String = ""
                            If g_iConnType = DB_TYPES.SQLITE Then
                                ' Each row is a granted, undeleted entry joined to its exit
                                ' through paired_activity_id, with times shown in local time.
                                ' total_seconds is the exit epoch minus the entry epoch, using now
                                ' when there is no exit. Example: entry at 10:00:00 and exit at
                                ' 10:05:30 gives 330.
                                sGenerateBadgeActivityView = "CREATE VIEW badge_activity_collater AS " _
                            & "SELECT activity_in.badge_no as badge_no_in,activity_out.badge_no as badge_no_out,activity_in.user_id AS user_id, activity_in.zone_end_id AS zone_entered_id, " _
                            & "activity_out.zone_start_id AS zone_exited_id, activity_in.reader_id AS reader_entered_id, " _
                            & "activity_out.reader_id AS reader_exited_id, datetime(activity_in.timestamp,'localtime') AS timestamp_entered, " _
                            & "datetime(activity_out.timestamp,'localtime') AS timestamp_exited, " _
                            & "activity_in.id AS badge_activity_id_entered, activity_out.id AS badge_activity_id_exited," _
                            & "CASE WHEN activity_out.entry_granted IS NULL THEN 'Null' WHEN activity_out.entry_granted THEN 'Granted' ELSE 'DENIED' END as out_entry_granted," _
                            & " CASE WHEN activity_in.entry_granted IS NULL THEN 'Null' WHEN activity_in.entry_granted THEN 'Granted' ELSE 'DENIED' END as in_entry_granted," _
                            & "             " _
                            & " (CASE WHEN activity_out.timestamp IS NULL THEN strftime('%s', 'now') ELSE strftime('%s', activity_out.timestamp) END - strftime('%s', activity_in.timestamp))  as total_seconds, " _
                            & " companies.id AS company_id  " _
                            & " from badge_activities activity_in " _
                            & " left join badge_activities activity_out on              " _
                            & "  activity_out.id = activity_in.paired_activity_id" _
                            & " left join users on users.id = activity_in.user_id " _
                            & " left join companies on users.company_id = companies.id" _
                            & " where activity_in.entry_granted AND activity_in.deleted_at IS NULL order by activity_in.timestamp"
                            ElseIf g_iConnType = DB_TYPES.MYSQL Then
                                ' Pairs each undeleted activity with the same user's next later
                                ' activity, found by a LIMIT 1 subquery, only if that row starts
                                ' in the zone the first one ended in and is undeleted.
                                ' total_seconds uses NOW() when there is no exit.
                                sGenerateBadgeActivityView = "CREATE ALGORITHM=UNDEFINED DEFINER=`root`@`localhost` SQL SECURITY DEFINER VIEW `badge_activity_collater` AS select `badge_in`.`user_id` AS `user_id`,`badge_in`.`zone_end_id` AS `zone_entered_id`,`badge_out`.`zone_start_id` AS `zone_exited_id`,`badge_in`.`timestamp` AS `timestamp_entered`,`badge_out`.`timestamp` AS `timestamp_exited`,`badge_in`.`id` AS `badge_activity_id_entered`,`badge_out`.`id` AS `badge_activity_id_exited`,(unix_timestamp(if(isnull(`badge_out`.`timestamp`),now(),`badge_out`.`timestamp`)) - unix_timestamp(`badge_in`.`timestamp`)) AS `total_seconds`,`companies`.`id` AS `company_id` from (((`badge_activities` `badge_in` left join `badge_activities` `badge_out` on(((`badge_in`.`user_id` = `badge_out`.`user_id`) and (`badge_in`.`timestamp` < `badge_out`.`timestamp`) and (`badge_out`.`id` = (select `badge_inner`.`id` AS `id` from `badge_activities` `badge_inner` where ((`badge_inner`.`timestamp` > `badge_in`.`timestamp`) and (`badge_inner`.`user_id` = `badge_in`.`user_id`)) order by `badge_inner`.`timestamp` limit 1)) and (`badge_in`.`zone_end_id` = `badge_out`.`zone_start_id`) and (`badge_out`.`deleted_at` IS NULL)))) left join `users` on((`users`.`id` = `badge_in`.`user_id`))) left join `companies` on((`users`.`company_id` = `companies`.`id`))) where (`badge_in`.`deleted_at` IS NULL) order by `badge_in`.`timestamp`"
                            End If


                            'create the badge_activity_collater view
                            If g_iConnType = DB_TYPES.SQLITE OrElse g_iConnType = DB_TYPES.MYSQL Then
                                ' The stored schema is read only for SQLite. MySQL gets "", so its
                                ' view is never dropped here and relies on OR REPLACE.
                                UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_1156_Creating_View_for_Badge_Activities"))
                                'See if the view needs deleted and recreated
                                Dim sCurrentSchema As String = If(g_iConnType = DB_TYPES.SQLITE, modDatabase.GetTableSchema("badge_activity_collater", Conn), "")
                                ' Both texts are cut one character before their last ")" and
                                ' compared. If they differ, the old view is dropped so that the IF
                                ' NOT EXISTS create below builds the new definition.
                                If sCurrentSchema <> "" AndAlso sCurrentSchema.Substring(0, sCurrentSchema.LastIndexOf(")") - 1) <>
                                              sGenerateBadgeActivityView.Substring(0, sGenerateBadgeActivityView.LastIndexOf(")") - 1) Then
                                    ExecuteNonQuery("DROP VIEW IF EXISTS badge_activity_collater", "", Conn, Trans)
                                End If

                                If g_iConnType = DB_TYPES.SQLITE Then
                                    ' An unchanged view was not dropped, so IF NOT EXISTS keeps
                                    ' the create from failing on it.
                                    sGenerateBadgeActivityView = sGenerateBadgeActivityView.Replace("CREATE VIEW", "CREATE VIEW IF NOT EXISTS")
                                ElseIf g_iConnType = DB_TYPES.MYSQL Then
                                    ' This Replace changes every "CREATE " in the text, and the
                                    ' MySQL text has only the leading one, so the view is always
                                    ' rewritten.
                                    sGenerateBadgeActivityView = sGenerateBadgeActivityView.Replace("CREATE ", "CREATE OR REPLACE ")
                                End If
                                ' A negative result marks the run as failed, but default data is
                                ' still inserted below.
                                If ExecuteNonQuery(sGenerateBadgeActivityView, sErr, Conn, Trans) < 0 Then
                                    bSuccess = False
                                End If
                            End If
                        End If

                        'Make sure critical data is available for normal operation
                        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_1173_Ensuring_Database_Initial_Entries_Exist"))
                        ' Runs after the index and view stages even if one failed, as long as
                        ' every table was created.
                        CreateXPEDefaultData(Conn, Trans)

                        ' Commits only when a transaction object exists; otherwise each statement
                        ' has already taken effect on its own.
                        If Trans IsNot Nothing Then
                            UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_1179_Committing_DB_Update_Transaction"))
                            Trans.Commit()
                            Trans.Dispose()
                            Trans = Nothing
                        End If

                        ' The connection is closed and released here, so the Finally block finds
                        ' Conn as Nothing on this path.
                        If Conn.State = ConnectionState.Open Then
                            Conn.Close()
                            Conn.Dispose()
                            Conn = Nothing
                        End If

                        If bSuccess Then
                            ' Trigger re-creation happens only after the connection is closed,
                            ' receiving Nothing for both connection and transaction.
                            PicturesTriggersCreate(Conn, Trans, sErr)
                            ExternalUsersTriggersCreate(Conn, Trans, sErr)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception from any stage lands here, is logged with GetExceptionText(ex, 25) and
            ' turns the result to failure.
            sErr = GetLocalizedResource("modDatabaseXPE_1204_Error_during_CreateDatabaseTables_") & vbCrLf & GetExceptionText(ex, 25)
            AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            bSuccess = False
        Finally
            ' Covers early exits and exceptions, so an open connection is always closed and
            ' disposed before the version write.
            If Conn IsNot Nothing Then
                If Conn.State = ConnectionState.Open Then
                    Conn.Close()
                End If
                Conn.Dispose()
                Conn = Nothing
            End If
        End Try


        'Update the version in the settings File
        If g_Settings IsNot Nothing Then
            ' Example: stored 35, max 40, backup 34. Success writes 40; failure writes 34, or 35
            ' when the backup version is 0 or -1.
            If bSuccess Then
                g_Settings.DBVersion = iMaxDBVersion
            Else
                If iDBBackupVersion > 0 Then
                    g_Settings.DBVersion = iDBBackupVersion
                Else
                    g_Settings.DBVersion = iDBVersion
                End If
            End If
        End If

        Return bSuccess

    End Function

    ''' <summary>
    ''' Looks up an undeleted server_reader row by GUID and inserts one if none exists, then
    ''' re-reads it to get the id. Returns the id, or -1 on failure, and sReaderName receives the
    ''' stored name. Error text stays in the local sErr.
    ''' </summary>
    Public Function FindOrCreateClientReader(sComputerName As String, sGuid As String,
                                Optional conn As DbConnection = Nothing,
                                Optional trans As DbTransaction = Nothing,
                                Optional ByRef sReaderName As String = "") As Int32
        Dim iReaderId = -1
        Dim l_strSQL As String
        Dim l_rsTmp As DataRowCollection

        Dim sErr As String = ""

        ' The default name is set before the lookup and replaced by the stored name when a row is
        ' found, so callers see the database name.
        sReaderName = "Client Reader : " & sComputerName

        ' Single quotes in the GUID are doubled so the value stays inside the SQL string literal.
        l_rsTmp = GetDataRowsBySQL("SELECT id,name from readers where deleted_at IS NULL and server_reader <> 0 and guid='" & Replace(sGuid, "'", "''") & "'", conn, trans, sErr)

        If l_rsTmp IsNot Nothing AndAlso l_rsTmp.Count > 0 Then
            iReaderId = NullToInteger(l_rsTmp(0).Item("id"), -1)
            sReaderName = NullToString(l_rsTmp(0).Item("name"), "")
        End If

        If iReaderId = -1 Then

            Dim sTimestamp = Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss")

            ' The new row is flagged server_reader = 1 so that the lookup above finds it on later
            ' calls.
            l_strSQL = "INSERT INTO readers (name,guid,server_reader,created_at,updated_at) VALUES('" & Replace(sReaderName, "'", "''") & "','" & Replace(sGuid, "'", "''") & "',1,NOW(),NOW());"

            ' Zero affected rows is treated as a failed insert.
            If ExecuteNonQuery(l_strSQL, "", conn, trans) = 0 Then
                sErr = "Error inserting into database."
                Return -1
            End If

            ' The re-read has no server_reader filter, so it takes the first undeleted reader with
            ' this GUID.
            l_rsTmp = GetDataRowsBySQL("SELECT id,name from readers where deleted_at IS NULL and guid='" & Replace(sGuid, "'", "''") & "'", conn, trans, sErr)

            If l_rsTmp IsNot Nothing AndAlso l_rsTmp.Count > 0 Then
                iReaderId = NullToInteger(l_rsTmp(0).Item("id"), -1)
                sReaderName = NullToString(l_rsTmp(0).Item("name"), "")
            Else
                sErr = "Error inserting reader into database: " & sErr
                Return -1
            End If
        End If

        Return iReaderId
    End Function

    'Create Server Reader
    Public Function FindOrCreateServerReader(Optional conn As DbConnection = Nothing,
                                    Optional trans As DbTransaction = Nothing,
                                    Optional ByRef sReaderName As String = "") As Int32
        ' Same lookup, insert and re-read sequence as FindOrCreateClientReader, but the GUID comes
        ' from the device id and the default name from this computer's name.
        Dim iReaderId = -1
        Dim l_strSQL As String
        Dim l_rsTmp As DataRowCollection

        Dim sErr As String = ""

        ' Replaced by the stored name when a matching reader already exists.
        sReaderName = "Server Reader : " & My.Computer.Name

        ' Each machine therefore maps to one server reader row through its device id.
        Dim sGuid = Ralvaria.Encryption.DeviceManagement.GetDeviceId 'this is the GUID for the reader

        ' Only undeleted rows with server_reader set count, so a reader with this GUID that lacks
        ' the flag leads to an insert.
        l_rsTmp = GetDataRowsBySQL("SELECT id,name from readers where deleted_at IS NULL and server_reader <> 0 and guid='" & Replace(sGuid, "'", "''") & "'", conn, trans, sErr)

        If l_rsTmp IsNot Nothing AndAlso l_rsTmp.Count > 0 Then
            iReaderId = NullToInteger(l_rsTmp(0).Item("id"), -1)
            sReaderName = NullToString(l_rsTmp(0).Item("name"), "")
        End If

        ' Runs only when the lookup found no row or the id read back as null.
        If iReaderId = -1 Then
            'No server reader so create one
            'OK add it
            Dim sTimestamp = Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss")

            l_strSQL = "INSERT INTO readers (name,guid,server_reader,created_at,updated_at) VALUES('" & Replace(sReaderName, "'", "''") & "','" & Replace(sGuid, "'", "''") & "',1,NOW(),NOW());"

            ' Returns -1 without retrying when no row was inserted.
            If ExecuteNonQuery(l_strSQL, "", conn, trans) = 0 Then
                sErr = "Error inserting into database."
                Return -1
            End If

            ' The first undeleted row with this GUID supplies the id and name returned to the
            ' caller.
            l_rsTmp = GetDataRowsBySQL("SELECT id,name from readers where deleted_at IS NULL and guid='" & Replace(sGuid, "'", "''") & "'", conn, trans, sErr)

            If l_rsTmp IsNot Nothing AndAlso l_rsTmp.Count > 0 Then
                iReaderId = NullToInteger(l_rsTmp(0).Item("id"), -1)
                sReaderName = NullToString(l_rsTmp(0).Item("name"), "")
            Else
                sErr = "Error inserting reader into database: " & sErr
                Return -1
            End If
        End If

        Return iReaderId
    End Function

End Module
