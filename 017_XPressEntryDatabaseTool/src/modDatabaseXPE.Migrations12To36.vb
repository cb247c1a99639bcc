' Data migrations 12 through 36 rewrite existing rows so they match newer schema and meaning. Each
' RunMigrationN shows a splash status and ignores the connection it is given, opening its own from
' modDatabase.g_sConn. It usually calls CreateTableIfNecessary on the table it touches, runs one
' or more SQL statements, shows failures with MsgBox, and closes the connection in Finally.
' Migrations 12, 13 and 16 pass the caller's transaction along, 17 to 23 run their statements with
' no transaction, and 27 to 35 begin and commit their own. A migration returns False only when its
' guard table has no schema; otherwise it returns True, even after a caught error.
Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports Ralvaria.DatabaseSync
Imports BCrypt.Net
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports Ralvaria.Certificates
Imports System.Security.Cryptography.X509Certificates

Partial Module modDatabaseXPE


    Private Function RunMigration12(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean

        ' Status text is the localized prefix followed by the migration number, for example the
        ' prefix then " 12".
        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 12")


        Try

            ' The conn argument is replaced here, so the statements below run on this new
            ' connection and not on the one the caller opened.
            conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.NOT_SET)
            conn.Open()
            ' An empty schema string is taken to mean reader_profiles is missing, so no data is
            ' touched and False is returned; Finally still closes the connection.
            If modDatabase.GetTableSchema("reader_profiles", conn) = "" Then
                Return False
            End If

            'Go through each table, and update ALL the dates in the table (setting them to UTC tz)

            For Each k As String In modDatabase.g_htTableCreateStatements.Keys

                ' Each table in g_htTableCreateStatements gets one UPDATE whose SET list is built
                ' from the date columns found in that table's create statement.
                Dim strSql As String = "UPDATE " & k & " SET "

                Dim strOutSql As String = ""

                ' Matching is a plain substring test on the whole create statement, so a table
                ' with zone_updated_at also matches here and both columns are converted.
                If modDatabase.g_htTableCreateStatements(k).ToString.Contains("updated_at") Then
                    strOutSql &= "updated_at=datetime(updated_at, 'utc') "
                End If
                If modDatabase.g_htTableCreateStatements(k).ToString.Contains("zone_updated_at") Then
                    ' A comma is added only when an earlier column was appended. A table with
                    ' updated_at and created_at yields "UPDATE t SET
                    ' updated_at=datetime(updated_at, 'utc') ,created_at=datetime(created_at,
                    ' 'utc') ".
                    If strOutSql <> "" Then
                        strOutSql &= ","
                    End If
                    strOutSql &= "zone_updated_at=datetime(zone_updated_at, 'utc') "
                End If

                If modDatabase.g_htTableCreateStatements(k).ToString.Contains("created_at") Then
                    If strOutSql <> "" Then
                        strOutSql &= ","
                    End If
                    strOutSql &= "created_at=datetime(created_at, 'utc') "
                End If
                If modDatabase.g_htTableCreateStatements(k).ToString.Contains("deleted_at") Then
                    If strOutSql <> "" Then
                        strOutSql &= ","
                    End If
                    strOutSql &= "deleted_at=datetime(deleted_at, 'utc') "
                End If

                ' SQLite's 'utc' modifier reads the stored value as local time and rewrites it as
                ' UTC, so running this migration twice would shift the values twice.
                If modDatabase.g_htTableCreateStatements(k).ToString.Contains("timestamp") Then
                    If strOutSql <> "" Then
                        strOutSql &= ","
                    End If
                    strOutSql &= "timestamp=datetime(timestamp, 'utc') "
                End If

                ' A table with none of the five column names produces an empty SET list and is
                ' skipped, since "UPDATE k SET " alone is not valid SQL.
                If strOutSql <> "" Then

                    ' A negative result means failure with the message in sErr; it is only shown,
                    ' and the loop goes on to the next table.
                    If modDatabase.ExecuteNonQuery(strSql & strOutSql, sErr, conn, trans, 0) < 0 Then
                        MsgBox(sErr)
                    End If

                End If
            Next

            ' The generic loop only knows five column names, so date columns with other names are
            ' converted explicitly, table by table, below.
            Dim strSQL2 As String = "update certificates_users SET starts_at=datetime(starts_at, 'utc'), ends_at=datetime(ends_at, 'utc')"
            Dim iChanged As Integer = modDatabase.ExecuteNonQuery(strSQL2, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

            strSQL2 = "update items SET requested_reorder_at=datetime(requested_reorder_at, 'utc'), last_counted_at=datetime(last_counted_at, 'utc')"
            iChanged = modDatabase.ExecuteNonQuery(strSQL2, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If


            strSQL2 = "update musters SET date_start=datetime(date_start, 'utc'), date_end=datetime(date_end, 'utc')"
            iChanged = modDatabase.ExecuteNonQuery(strSQL2, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

            strSQL2 = "update reader_activities SET logged_in_at=datetime(logged_in_at, 'utc') " & _
                " ,logged_out_at=datetime(logged_out_at, 'utc')" & _
                " ,door_last_updated_at=datetime(door_last_updated_at, 'utc')" & _
                " ,reader_last_active_at=datetime(reader_last_active_at, 'utc')"


            iChanged = modDatabase.ExecuteNonQuery(strSQL2, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

            strSQL2 = "update server_activities SET booted_at=datetime(booted_at, 'utc')  " & _
                ",checked_in_at=datetime(checked_in_at, 'utc')"

            iChanged = modDatabase.ExecuteNonQuery(strSQL2, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

            'Models::ScheduledTask

            strSQL2 = "update scheduled_tasks SET last_execution=datetime(last_execution, 'utc') "

            iChanged = modDatabase.ExecuteNonQuery(strSQL2, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

            'badges
            modDatabase.CreateTableIfNecessary("badges", sErr, conn, trans, Nothing, Nothing)

            strSQL2 = "update badges SET expiration_date=datetime(expiration_date, 'utc') " & _
     " ,activation_date=datetime(activation_date, 'utc')"

            iChanged = modDatabase.ExecuteNonQuery(strSQL2, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

        Catch ex As Exception

            ' The caller's transaction is rolled back only if it belongs to this connection and
            ' the connection is still open.
            If Not conn Is Nothing AndAlso Not trans Is Nothing AndAlso trans.Connection Is conn AndAlso conn.State = ConnectionState.Open Then

                'We are in a transaction, and it failed. Roll it back.
                trans.Rollback()

            End If

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        ' Reached after success and after a caught exception alike, so True does not mean every
        ' statement succeeded.
        Return True

    End Function

    Private Function RunMigration13(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 13")


        Try

            conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.NOT_SET)
            conn.Open()
            ' A missing pictures table ends the migration with False before anything is changed.
            If modDatabase.GetTableSchema("pictures", conn) = "" Then
                Return False
            End If

            'carry forward the pictures 
            modDatabase.CreateTableIfNecessary("pictures", sErr, conn, trans, Nothing, Nothing)

            ' length() on a stored blob gives its byte count, so picture_size is filled from each
            ' row's own data; this statement's result is not checked.
            Dim strSQL As String = "update pictures SET picture_size=length(picture) "

            modDatabase.ExecuteNonQuery(strSQL, sErr, conn, trans, 0)

            ' VACUUM rebuilds the SQLite database file, which returns space to the file system
            ' after large changes.
            strSQL = "VACUUM"
            Dim iChanged As Integer = modDatabase.ExecuteNonQuery(strSQL, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

        Catch ex As Exception

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then

                'We are in a transaction, and it failed. Roll it back.
                trans.Rollback()

            End If

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function


    Private Function RunMigration16(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 16")

        Try

            conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.NOT_SET)
            conn.Open()
            ' A missing readers table ends the migration with False before anything is changed.
            If modDatabase.GetTableSchema("readers", conn) = "" Then
                Return False
            End If

            'update the 'Server Readers' with the new serverguid.
            modDatabase.CreateTableIfNecessary("readers", sErr, conn, Nothing, Nothing, Nothing)

            'Get the guid for the server, all we need to worry about is the first server reader.
            Dim strDeviceGUID As String = Ralvaria.Encryption.DeviceManagement.GetDeviceId()
            Dim strSQL As String
            ' The id returned here chooses the single reader row that may receive the device guid.
            Dim iServerReaderId As Integer = FindOrCreateServerReader(conn, trans, "")
            ' Single quotes in the device id are doubled so it stays one SQL string literal. The
            ' row is changed only if it is not deleted, has no external_id and has no guid yet, so
            ' a guid already set is kept.
            strSQL = "UPDATE readers set guid='" & Replace(strDeviceGUID, "'", "''") & "', updated_at=NOW() WHERE " & "(deleted_at IS NULL) " & " AND id=" & iServerReaderId & " AND (external_id IS NULL) " & " AND (guid is NULL or guid='')"
            Dim iChanged As Integer = modDatabase.ExecuteNonQuery(strSQL, sErr, conn, trans, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If


        Catch ex As Exception

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then

                'We are in a transaction, and it failed. Roll it back.
                trans.Rollback()

            End If

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function

    Private Function RunMigration17(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 17")

        Try

            conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.NOT_SET)
            conn.Open()

            If modDatabase.GetTableSchema("badge_activities", conn) = "" Then
                Return False
            End If

            ' From here on the statements get Nothing as the transaction, so each one applies on
            ' its own.
            modDatabase.CreateTableIfNecessary("badge_activities", sErr, conn, Nothing, Nothing, Nothing)

			' For each activity, pairs the same user's earliest later granted, undeleted activity.
			' Times 08:00 (id 1), 12:00 (id 2), 17:00 (id 3) give 1→2, 2→3 and 3→NULL. Every row
			' is overwritten, and rows with no later match get NULL.
			Dim strSQL As String = "UPDATE badge_activities SET paired_activity_id =                           (select activity_inner.id  from badge_activities activity_inner where                      (activity_inner.user_id = badge_activities.user_id)                       AND (activity_inner.timestamp > badge_activities.timestamp)                       and activity_inner.deleted_at IS NULL                       AND activity_inner.entry_granted                        AND activity_inner.timestamp >= badge_activities.timestamp                       order by activity_inner.timestamp limit 1) "
			Dim iChanged As Integer = modDatabase.ExecuteNonQuery(strSQL, sErr, conn, Nothing, 0)
			If iChanged < 0 Then
				MsgBox(sErr)
			End If

		Catch ex As Exception

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function

    Private Function RunMigration18(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 18")

        Try

            conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.NOT_SET)
            conn.Open()
            If modDatabase.GetTableSchema("badge_activities", conn) = "" Then
                Return False
            End If

            modDatabase.CreateTableIfNecessary("badge_activities", sErr, conn, Nothing, Nothing, Nothing)
            Dim strSql As String = ""
            ' The index is created first so the paired_activity_id lookups in the next statement
            ' can use it; IF NOT EXISTS keeps a rerun from failing.
            strSql = "CREATE INDEX IF NOT EXISTS badge_activities_paired_activity_id ON badge_activities(paired_activity_id)"
            Dim iChanged As Integer = modDatabase.ExecuteNonQuery(strSql, sErr, conn, Nothing, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If


            'In Each record only have one paired activity ID, even if this paired activity is also paired to different activity
            'e.g. A is paired to B, A is paired to C but B is paired to D.
            'Now each activity can only be paired to one activity only. 
            'So in this case, A is paired to ether B, since it comes first, and tapped before C.
            'But C will no longer be paired to anything
            'Finally B is paired to D.
            strSql = "UPDATE badge_activities SET paired_activity_id = NULL " & _
                 " WHERE paired_activity_id IS NOT NULL AND " & _
                 " (SELECT id from badge_activities as ba_later WHERE ba_later.paired_activity_id = badge_activities.paired_activity_id" & _
                 " AND ba_later.timestamp > badge_activities.timestamp) IS NOT NULL "
            iChanged = modDatabase.ExecuteNonQuery(strSql, sErr, conn, Nothing, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

		Catch ex As Exception

			MsgBox(ex.Message)

		Finally

			If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
				conn.Close()
			End If

		End Try

        Return True

	End Function

    ''' <summary>
    ''' No return type is declared, so the Boolean values come back boxed as Object; the same holds
    ''' for migrations 23 to 36.
    ''' </summary>
    Private Function RunMigration20(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String)

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 20")

        Try

            conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.NOT_SET)
            conn.Open()

            If modDatabase.GetTableSchema("badge_activities", conn) = "" Then
                Return False
            End If

            modDatabase.CreateTableIfNecessary("badge_activities", sErr, conn, Nothing, Nothing, Nothing)

            ' Recomputes every pairing the way migration 17 does, replacing whatever 17 and 18
            ' left. A candidate must also end in a different zone, and a NULL zone_end_id on
            ' either side makes the comparison NULL, so that pair is skipped.
            Dim strSQL As String = "UPDATE badge_activities SET paired_activity_id =                           (select activity_inner.id  from badge_activities activity_inner where                      (activity_inner.user_id = badge_activities.user_id)                       AND (activity_inner.timestamp > badge_activities.timestamp)                       and activity_inner.deleted_at IS NULL                       AND activity_inner.zone_end_id <> badge_activities.zone_end_id                       AND activity_inner.entry_granted                        AND activity_inner.timestamp >= badge_activities.timestamp                       order by activity_inner.timestamp limit 1) "
            Dim iChanged As Integer = modDatabase.ExecuteNonQuery(strSQL, sErr, conn, Nothing, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

        Catch ex As Exception

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function

    Private Function RunMigration23(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String)

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 23")

        Try

            conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.NOT_SET)
            conn.Open()

            If modDatabase.GetTableSchema("readers", conn) = "" Then
                Return False
            End If

            modDatabase.CreateTableIfNecessary("readers", sErr, conn, Nothing, Nothing, Nothing)

            ' Sets the flag on at most one reader: the undeleted row named 'Server Reader' with
            ' the lowest external_id, where SQLite sorts NULL first. No other row is reset to 0.
            Dim strSQL As String = "UPDATE readers set server_reader=1 WHERE id IN(SELECT id from readers where deleted_at IS NULL and name='Server Reader' ORDER BY external_id ASC LIMIT 1)"
            Dim iChanged As Integer = modDatabase.ExecuteNonQuery(strSQL, sErr, conn, Nothing, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

        Catch ex As Exception

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function

    Private Function RunMigration27(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String)

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 27")

        Try


            Dim strSQL As String

            conn = NewDBConnection(g_sConn, DB_TYPES.NOT_SET)
            conn.Open()


            ' This migration opens its own transaction on the new connection and commits it at the
            ' end.
            trans = conn.BeginTransaction()

            CreateTableIfNecessary("startup_import_tables", sErr, conn, trans, Nothing, Nothing)

            ' Rows whose import_sql starts with the picture-parameter prefix have that text moved
            ' to picture_import_params, with import_sql blanked and is_picture set. SQLite LIKE
            ' ignores ASCII case, so a lower-case prefix also matches.
            strSQL = "UPDATE startup_import_tables set picture_import_params=import_sql,import_sql='',is_picture=1 where import_sql like 'PICTURE IMPORT PARAMETERS: %'"


            ' Nothing is passed as the transaction here even though one is open on this
            ' connection.
            Dim iChanged As Integer = modDatabase.ExecuteNonQuery(strSQL, sErr, conn, Nothing, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If


            CreateTableIfNecessary("pictures", sErr, conn, trans, Nothing, Nothing)

            ' There is no WHERE clause, so every picture row gets file_type 'jpg' whatever it held
            ' before.
            strSQL = "UPDATE pictures set file_type='jpg'"

            iChanged = modDatabase.ExecuteNonQuery(strSQL, sErr, conn, Nothing, 0)
            If iChanged < 0 Then
                MsgBox(sErr)
            End If

            ' Commit, Dispose and clearing trans run only when no exception was thrown; on failure
            ' control goes to the Catch block instead.
            trans.Commit()
            trans.Dispose()
            trans = Nothing

        Catch ex As Exception

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then

                'We are in a transaction, and it failed. Roll it back.
                trans.Rollback()

            End If

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function

    Private Function RunMigration28(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String)

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 28")

        Try

            conn = NewDBConnection(g_sConn, DB_TYPES.NOT_SET)
            conn.Open()


            trans = conn.BeginTransaction()

            'We need to first ensure the structure of the table is correct.
            Dim htRenameFields As New Dictionary(Of String, String)
            ' The rename map tells CreateTableIfNecessary that the old zone_end_id column becomes
            ' zone_id. This structural change is the whole migration; no rows are updated.
            htRenameFields.Add("zone_end_id", "zone_id")
            ' The table rebuild runs inside the transaction opened just above, so a failure inside
            ' it reaches the rollback in Catch.
            CreateTableIfNecessary("muster_activities", sErr, conn, trans, htRenameFields, Nothing)


            trans.Commit()
            trans.Dispose()
            trans = Nothing


        Catch ex As Exception

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then

                'We are in a transaction, and it failed. Roll it back.
                trans.Rollback()

            End If

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function

    Private Function RunMigration32(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String)

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 32")

        Try

            conn = NewDBConnection(g_sConn, DB_TYPES.NOT_SET)
            conn.Open()


            trans = conn.BeginTransaction()

            CreateTableIfNecessary("readers", sErr, conn, trans, Nothing, Nothing)

            'Copy all the settings for each reader from their profiles.

            Dim strSQL As String

            ' Every reader row, deleted or not, is refreshed from its profile. A reader whose
            ' profile_id matches no profile gets NULL in each copied column, while freedom_name is
            ' always set to the fixed text.
            strSQL = "UPDATE readers set freedom_ip=(select freedom_ip from reader_profiles where reader_profiles.id = readers.profile_id)," & _
                         "freedom_name='Freedom Board'," & _
                         "freedom_port=(select freedom_port from reader_profiles where reader_profiles.id = readers.profile_id)," & _
                         "freedom_success=(select freedom_success from reader_profiles where reader_profiles.id = readers.profile_id)," & _
                         "freedom_debug=(select freedom_debug from reader_profiles where reader_profiles.id = readers.profile_id)," & _
                         "freedom_enqueue_requests=(select freedom_enqueue_requests from reader_profiles where reader_profiles.id = readers.profile_id)"

            ' The result is not checked, so a failed update is still followed by Commit.
            modDatabase.ExecuteNonQuery(strSQL, sErr, conn, trans, 0)

            trans.Commit()
            trans.Dispose()
            trans = Nothing


        Catch ex As Exception

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then

                'We are in a transaction, and it failed. Roll it back.
                trans.Rollback()

            End If

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function

    Private Function RunMigration35(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String)

        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 35")

        Try

            conn = NewDBConnection(g_sConn, DB_TYPES.NOT_SET)
            conn.Open()


            trans = conn.BeginTransaction()

            CreateTableIfNecessary("readers", sErr, conn, trans, Nothing, Nothing)

            Dim strSQL As String

            ' external_reader becomes 0 when external_id is NULL or empty and 1 otherwise, for
            ' example '17' gives 1; every reader row is rewritten.
            strSQL = "UPDATE readers set external_reader= CASE WHEN external_id IS NULL OR external_id='' THEN 0 ELSE 1 END "

            ' As in migration 32, the result is ignored and the transaction is committed either
            ' way.
            modDatabase.ExecuteNonQuery(strSQL, sErr, conn, trans, 0)

            trans.Commit()
            trans.Dispose()
            trans = Nothing


        Catch ex As Exception

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then

                'We are in a transaction, and it failed. Roll it back.
                trans.Rollback()

            End If

            MsgBox(ex.Message)

        Finally

            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If

        End Try

        Return True

    End Function

    Private Function RunMigration36(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String)

        ' The status line is still shown so the splash progress matches the other migrations,
        ' although nothing is changed.
        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 36")

        'This is actually empty. It is here for a basic Reader.dat export database schema with Reader <7.2.1266
        Return True

    End Function

End Module
