' Upgrades an existing database one numbered step at a time, each step applying one schema or data
' change and showing its number on the splash status. The conn and trans arguments are passed
' ByVal, so steps that open their own connection replace them only locally, and several steps
' ignore them and call modDatabase with no connection at all. Every step that checks a table with
' GetTableSchema returns False when that table is absent. Steps 38, 40 and 41 run in a transaction
' that the Finally block commits unless the Catch already rolled it back and cleared it. Steps 68
' to 85 use an open connection with no transaction, show failures in a message box, and still
' return True.
Imports System.Data.Common
Imports Newtonsoft.Json
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Utilities

Partial Module modDatabaseXPE
    ''' <summary>
    ''' Each migration step opens its own connection and transaction, reports progress on the splash
    ''' screen, and returns False when a required table is missing or the step fails.
    ''' </summary>
    Private Function RunMigration38(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 38")
        Try
            ' A fresh connection is opened from g_sConn, so whatever connection the caller passed
            ' is not used.
            conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.DB_IGNORE)
            conn.Open()
            trans = conn.BeginTransaction
            modDatabase.CreateTableIfNecessary("alerts", sErr, conn, trans)
        Catch ex As Exception
            sErr = ex.Message
            ' The Finally block still runs after this Return. Setting trans and conn to Nothing
            ' here is what stops it from committing a transaction that was just rolled back, or
            ' closing the connection a second time.
            If trans IsNot Nothing Then
                trans.Rollback()
                trans.Dispose()
                trans = Nothing
            End If
            If conn IsNot Nothing Then
                conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
            Return False
        Finally
            If trans IsNot Nothing Then
                trans.Commit()
                trans.Dispose()
                trans = Nothing
            End If
            If conn IsNot Nothing Then
                conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try
        Return True
    End Function

    Private Function RunMigration40(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 40")
        Try
            conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.DB_IGNORE)
            conn.Open()
            trans = conn.BeginTransaction
            ' Returning here still runs Finally, which commits the empty transaction and closes
            ' the connection.
            If modDatabase.GetTableSchema("settings", conn) = "" Then
                Return False
            End If
            Dim sSQL As String = ""
            ' DBNull is the default, so when no synchronizer_from_service row exists the new
            ' setting ends up "0".
            Dim rowSyncService As Object = DBNull.Value
            modDatabase.CreateTableIfNecessary("settings", sErr, conn, trans)

            Dim rows As DataRowCollection = modDatabase.GetDataRowsBySQL("SELECT * FROM settings WHERE name='synchronizer_from_service'", conn, trans, "", -1)
            If rows.Count > 0 Then
                rowSyncService = rows(0).Item("value")
            End If
            ' This is an upsert. A count of 0 inserts the synchronizer_method row; any other count
            ' updates every row with that name.
            If modDatabase.ExecuteScalarQuery("SELECT COUNT(*) FROM settings WHERE name='synchronizer_method'", "", conn, trans) = 0 Then
                sSQL = "INSERT INTO settings (value,name,updated_at) VALUES (@setting_value,'synchronizer_method',NOW())"
            Else
                sSQL = "UPDATE settings SET updated_at=NOW(), value=@setting_value WHERE name='synchronizer_method' "
            End If
            sSQL = modDatabase.SQL_NOW(sSQL, conn)
            Dim settingValue = modDatabase.NewDbParameter("setting_value", DbType.String)
            Dim cmd = modDatabase.NewDbCommand(sSQL, conn, trans)
            ' The old setting maps to the new one. A stored value of "True" gives "1", and any
            ' other value, a NULL value or a missing row gives "0".
            If rowSyncService IsNot DBNull.Value AndAlso NullToString(rowSyncService) = "True" Then
                settingValue.Value = "1"
            Else
                settingValue.Value = "0"
            End If
            cmd.Parameters.Add(settingValue)
            ' Both SQL variants take the value through the single @setting_value parameter, so the
            ' same command setup serves the insert and the update.
            cmd.Prepare()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            sErr = ex.Message
            If trans IsNot Nothing Then
                trans.Rollback()
                trans.Dispose()
                trans = Nothing
            End If
            Return False
        Finally
            If trans IsNot Nothing Then
                trans.Commit()
                trans.Dispose()
                trans = Nothing
            End If
            If conn IsNot Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If
        End Try
        Return True
    End Function

    Private Function RunMigration41(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Users - Remove Code & Code2
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 41")
        Try
            conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.DB_IGNORE)
            conn.Open()
            trans = conn.BeginTransaction
            modDatabase.CreateTableIfNecessary("users", sErr, conn, trans)
        Catch ex As Exception
            ' Unlike step 38, conn is not cleared here, so the Finally block closes and disposes
            ' it after the rollback.
            sErr = ex.Message
            If trans IsNot Nothing Then
                trans.Rollback()
                trans.Dispose()
                trans = Nothing
            End If
            Return False
        Finally
            If trans IsNot Nothing Then
                trans.Commit()
                trans.Dispose()
                trans = Nothing
            End If
            If conn IsNot Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If
        End Try
        Return True
    End Function

    Private Function RunMigration43(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Users - Extended User fields enabled
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 43")
        Try
            ' This step uses neither the passed connection nor a transaction. It works through the
            ' global connection string.
            modDatabase.CreateTableIfNecessary("settings", sErr)
            ' g_Settings is replaced by a fresh cProgramSettings built on the global connection,
            ' before any user-defined field is filled in.
            g_Settings = New cProgramSettings(New Ralvaria.Utilities.cDb(modDatabase.g_sConn, cDb.GetDbConnNameType(modDatabase.g_iConnType)))
            For i As Integer = 1 To 4
                ' For each i from 1 to 4, the query takes the first non-empty user_field_name_i
                ' from any non-deleted user. With i = 2, for example, it selects user_field_name_2
                ' AS udf with LIMIT 1, and the result fills NCUDF2.
                Dim sSQL As String = "SELECT user_field_name_" & i & " as udf from users where users.user_field_name_" & i & " IS NOT NULL and user_field_name_" & i & " <> '' AND users.deleted_at IS NULL LIMIT 1"
                Dim rows As DataRowCollection = modDatabase.GetDataRowsBySQL(sSQL)
                ' A field with no matching user keeps whatever value the new cProgramSettings gave
                ' it. Every field found is stored as a text-type UDF.
                If rows IsNot Nothing AndAlso rows.Count > 0 Then
                    Select Case i
                        Case 1
                            g_Settings.NCUDF1 = New Ralvaria.Models.UDFWithType(rows(0).Item("udf"), Ralvaria.Models.UDFWithType.UDF_TYPES.UDF_TEXT)
                        Case 2
                            g_Settings.NCUDF2 = New Ralvaria.Models.UDFWithType(rows(0).Item("udf"), Ralvaria.Models.UDFWithType.UDF_TYPES.UDF_TEXT)
                        Case 3
                            g_Settings.NCUDF3 = New Ralvaria.Models.UDFWithType(rows(0).Item("udf"), Ralvaria.Models.UDFWithType.UDF_TYPES.UDF_TEXT)
                        Case 4
                            g_Settings.NCUDF4 = New Ralvaria.Models.UDFWithType(rows(0).Item("udf"), Ralvaria.Models.UDFWithType.UDF_TYPES.UDF_TEXT)
                    End Select
                End If

            Next
        Catch ex As Exception

        End Try
        ' An exception anywhere in the loop is caught and dropped, so fields after the failing one
        ' stay unset and True is still returned.
        Return True
    End Function

    Private Function RunMigration44(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Readers - Update server reader name
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 44")

        If modDatabase.GetTableSchema("readers") = "" Then
            Return False
        End If

        Dim sGuid As String = Ralvaria.Encryption.DeviceManagement.GetDeviceId
        ' Single quotes in the computer name and device id are doubled so they can sit inside SQL
        ' string literals. Only rows still named exactly 'Server Reader' for this device match, so
        ' running the step again changes nothing once the name carries the computer name.
        Dim sSQL As String = "UPDATE readers set name='Server Reader : " & Replace(My.Computer.Name, "'", "''") & "', updated_at=NOW() WHERE guid='" & Replace(sGuid, "'", "''") & "' and deleted_at IS NULL and name='Server Reader'"
        Dim sErrLocal As String = ""
        ' The error goes into a local variable and is never copied to sErr, so the step returns
        ' True even if the update fails.
        modDatabase.ExecuteNonQuery(sSQL, sErrLocal)
        Return True
    End Function

    Private Function RunMigration50(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 50")
        ' The step does nothing beyond checking that settings exists.
        If modDatabase.GetTableSchema("settings") = "" Then
            Return False
        End If
        Return True
    End Function

    Private Function RunMigration54(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Clean up any invalid date times.
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 54")
        If modDatabase.GetTableSchema("settings") = "" Then
            Return False
        End If
        ' Runs only when the settings table exists.
        CleanUpInvalidDateTimes()
        Return True
    End Function

    Private Function RunMigration56(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Update Reader type to default XPE - lets force type to rely on config
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 56")
        If modDatabase.GetTableSchema("rfid_readers") = "" Then
            Return False
        End If
        ' Rows whose type id equals the id of the reader_types row named for the XPE type are set
        ' to the XPE enum's integer value. If no reader_types row has that name, the subquery
        ' yields NULL, the comparison is never true, and no rows change.
        Dim sSQL As String = "UPDATE rfid_readers set rfid_reader_type_id=" & CInt(Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.RFID_XPE) & " WHERE rfid_reader_type_id=(SELECT ID from reader_types where name='" & Replace(Ralvaria.RFID.modRFIDHelpers.GetReaderTypeName(Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.RFID_XPE), "'", "''") & "')"
        Dim sErrLocal As String = ""
        modDatabase.ExecuteNonQuery(sSQL, sErrLocal)
        Return True
    End Function

    Private Function RunMigration58(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'HASP Update - Zones - fix any existing custom zones to be hazard area
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 58")
        If modDatabase.GetTableSchema("zones") = "" Then
            Return False
        End If
        Dim sSQL As String = ""
        ' sSQL serves only as the message argument for this call. Any text it receives is
        ' overwritten by the UPDATE on the next line.
        modDatabase.CreateTableIfNecessary("zones", sSQL)
        ' Zones that are neither outside nor muster points become hazard areas. A row with NULL in
        ' either flag does not match.
        sSQL = "UPDATE zones set is_hazard_area=1 WHERE zone_outside=0 and is_muster_point=0"
        Dim sErrLocal As String = ""
        modDatabase.ExecuteNonQuery(sSQL, sErrLocal)
        Return True
    End Function

    Private Function RunMigration59(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'HASP Update - Badge_activities - Add missing user_names
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 59")
        If modDatabase.GetTableSchema("badge_activities") = "" Then
            Return False
        End If
        Dim sSQL As String = ""
        ' As in step 58, sSQL only takes the message from this call before it is reassigned.
        modDatabase.CreateTableIfNecessary("badge_activities", sSQL)
        ' Only rows with an empty user_name are filled in. A user_id with no matching user, or a
        ' NULL first or last name, yields NULL because SQLite's || returns NULL when either side
        ' is NULL.
        sSQL = "UPDATE badge_activities set user_name =(select first_name || ' ' || last_name from users where users.id=badge_activities.user_id) WHERE user_name IS NULL OR user_name=''"
        Dim sErrLocal As String = ""
        modDatabase.ExecuteNonQuery(sSQL, sErrLocal)
        Return True
    End Function

    Private Function RunMigration66(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Update muster_activities updated_at so it can sync
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 66")
        If modDatabase.GetTableSchema("muster_activities") = "" Then
            Return False
        End If
        ' Soft-deleted rows keep their old updated_at.
        Dim sSQL As String = "UPDATE muster_activities set updated_at=NOW() WHERE deleted_at IS NULL "
        Dim sErrLocal As String = ""
        modDatabase.ExecuteNonQuery(sSQL, sErrLocal)
        Return True
    End Function

    Private Function RunMigration68(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Cleanup readers and reflect correct server reader.
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 68")
        Try
            conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.DB_IGNORE)
            conn.Open()
            ' An early Return here still runs Finally, which closes the connection.
            If modDatabase.GetTableSchema("readers", conn) = "" Then
                Return False
            End If
            modDatabase.CreateTableIfNecessary("readers", sErr, conn)
            Dim sGuid As String = Ralvaria.Encryption.DeviceManagement.GetDeviceId
            ' Only readers carrying this device's id are flagged as the server reader. Rows with
            ' other ids keep their current server_reader value.
            Dim sSQL As String = "UPDATE readers set server_reader=1 WHERE deleted_at IS NULL and guid='" & Replace(sGuid, "'", "''") & "'"
            Dim iResult As Integer = modDatabase.ExecuteNonQuery(sSQL, sErr, conn)
            If iResult < 0 Then
                MsgBox(sErr)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' No return type is declared, so the Boolean results are returned as Object.
    ''' </summary>
    Private Function RunMigration78(conn As DbConnection, trans As DbTransaction, ByRef sErr As String)
        'Update ID Works View with Badge (HASP-222)
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 78")
        Try
            conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.DB_IGNORE)
            conn.Open()
            Dim sSQL As String = ""
            If modDatabase.GetTableSchema("users", conn) = "" Then
                Return False
            End If

            ' The view is dropped first so the CREATE VIEW below does not fail when the view
            ' already exists, for example on a rerun. A failed drop only shows a message, and the
            ' step carries on.
            sSQL = "DROP VIEW IF EXISTS id_works_badges"
            If modDatabase.ExecuteNonQuery(sSQL, sErr, conn) < 0 Then
                MsgBox(sErr)
            End If

            ' The view has one row per non-deleted badge. Because users is left-joined, a badge
            ' with no matching user has u.deleted_at NULL and still passes the WHERE clause, with
            ' empty user columns. group_name is the user's active group membership with the oldest
            ' updated_at.
            sSQL = "create view id_works_badges AS  SELECT u.employee_no as employee_no, u.first_name as first_name, u.last_name as last_name, companies.name as company_name,  " &
                    vbTab & "(SELECT groups.name from groups_users inner join groups on groups_users.group_id = groups.id WHERE groups_users.deleted_at IS NULL AND groups_users.user_id = u.id ORDER by groups_users.updated_at ASC LIMIT 1) as group_name, " &
                    "roles.name as role_name, pictures.picture as picture,  badges.badge_no FROM badges left join users as u on badges.user_id = u.id left join companies on companies.id = u.company_id left join pictures on pictures.id = u.picture_id left join roles on roles.id = u.role_id " &
                    "WHERE badges.deleted_at IS NULL AND u.deleted_at IS NULL"

            If modDatabase.ExecuteNonQuery(sSQL, sErr, conn) < 0 Then
                MsgBox(sErr)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
        Return True
    End Function

    Private Function RunMigration83(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 83")
        Try
            conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.DB_IGNORE)
            conn.Open()
            If modDatabase.GetTableSchema("users", conn) = "" Then
                Return False
            End If
            modDatabase.CreateTableIfNecessary("users", sErr, conn)
            ' SQL evaluates every right-hand side against the row's values from before the update.
            ' A row whose zone_updated_at was 10:00 therefore ends with current_zone_timestamp at
            ' 10:00 and zone_updated_at at the run time.
            Dim sSQL As String = "UPDATE users set current_zone_timestamp=zone_updated_at,zone_updated_at=NOW() WHERE deleted_at IS NULL"
            Dim iResult As Integer = modDatabase.ExecuteNonQuery(sSQL, sErr, conn)
            If iResult < 0 Then
                MsgBox(sErr)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
        Return True
    End Function

    Private Function RunMigration84ActivityAttachments(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Attachments table is already used in TagTrakker so rename during migration to prevent crashing.
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 84")
        Try
            conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.DB_IGNORE)
            conn.Open()
            ' When attachments is absent, for example because an earlier run already dropped it,
            ' the step returns False and touches nothing.
            If modDatabase.GetTableSchema("attachments", conn) = "" Then
                Return False
            End If
            ' A settings row named DBVersion with an id above 0 marks this database as one whose
            ' attachments table must stay as it is, so the step returns True without copying or
            ' dropping anything.
            If modDatabase.ExecuteScalarQuery("SELECT id from settings where name='DBVersion'", "", conn) > 0 Then
                MsgBox("Updating TagTrakker database in XPE. Do not change attachments table.")
                Return True
            End If
            ' The copy must come before the DROP below, which removes the only other copy of the
            ' attachment rows. The DROP is skipped when the copy fails.
            Dim sSQL As String = "Create table activity_attachments as SELECT * from attachments"
            If modDatabase.ExecuteNonQuery(sSQL, sErr, conn) < 0 Then
                MsgBox("Error during creation of activity_attachments: " & vbCrLf & sErr)
                Return False
            End If
            sSQL = "DROP TABLE attachments"
            ' A failed drop leaves both tables in place and still returns True.
            If modDatabase.ExecuteNonQuery(sSQL, sErr, conn) < 0 Then
                MsgBox("Error during creation of activity_attachments: " & vbCrLf & sErr)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
        Return True
    End Function

    Private Function RunMigration85ReadersAntennaPort(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'RFID Readers do not store the configured port. Resolves a potential bug created by middleware since 3.4.
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 85")
        Try
            conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.DB_IGNORE)
            conn.Open()
            ' The boolean conversion runs before the schema check, so it happens even when this
            ' step then returns False.
            RunMigrationConvertBooleanToNotNull(conn, trans, sErr)
            Dim currSchema As String = modDatabase.GetTableSchema("readers", conn)
            ' A readers table that already has antenna_port causes an early return, which makes a
            ' rerun stop here.
            If currSchema = "" Or currSchema.Contains("antenna_port") Then
                Return False
            End If
            ' The backup must exist before CreateTableIfNecessary runs on readers, because the
            ' update below reads antenna_number from the backup and not from readers. If the copy
            ' fails, only a message is shown and the later steps go on.
            Dim sSQL As String = "CREATE TABLE readers_antenna_port_backup AS SELECT * from readers "
            If modDatabase.ExecuteNonQuery(sSQL, sErr, conn) < 0 Then
                MsgBox("Error during creation of readers_antenna_port_backup: " & vbCrLf & sErr)
            End If
            modDatabase.CreateTableIfNecessary("readers", sErr, conn)
            ' Each reader gets antenna_port from the backup row with the same id. A reader with no
            ' backup row gets NULL.
            sSQL = "update readers set antenna_port=(select antenna_number from readers_antenna_port_backup where readers_antenna_port_backup.id = readers.id LIMIT 1)"
            If modDatabase.ExecuteNonQuery(sSQL, sErr, conn) < 0 Then
                MsgBox("Error during update of readers_antenna_port: " & vbCrLf & sErr)
            End If
            ' The backup is dropped even if the update above reported an error.
            sSQL = "DROP TABLE readers_antenna_port_backup"
            If modDatabase.ExecuteNonQuery(sSQL, sErr, conn) < 0 Then
                MsgBox("Error during drop readers_antenna_port_backup: " & vbCrLf & sErr)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' No splash status is shown. The update runs through modDatabase's default connection, and its
    ''' error is kept only in a local variable.
    ''' </summary>
    Private Function RunMigration86(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Touch zones
        Dim sSQL As String = "UPDATE zones set updated_at=NOW() where deleted_at IS NULL"
        Dim sErrLocal As String = ""
        modDatabase.ExecuteNonQuery(sSQL, sErrLocal)
        Return True
    End Function

    Private Function RunMigration87(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        'Convert boolean columns to not null
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 87")
        ' The same conversion also runs at the start of step 85, here with the caller's connection
        ' and transaction.
        RunMigrationConvertBooleanToNotNull(conn, trans, sErr)
        Return True
    End Function

End Module
