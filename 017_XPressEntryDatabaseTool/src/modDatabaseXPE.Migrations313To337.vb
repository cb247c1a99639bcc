' Brings an existing database schema and its data forward through a series of numbered migration
' steps, plus a few helpers. Each RunMigration function takes a connection, a transaction and a
' ByRef error string, and returns True on success, writing a message into sErr on failure. Most
' steps first read the schema with TOP 0 or TOP 1 queries, then decide from the columns present
' whether to alter tables or copy data. Steps 313, 319, 328 and 335 (when given a connection) work
' inside the caller's transaction. Steps 330, 334 and 337 open their own connection from g_sConn
' and commit or roll back by themselves. RemoveColumnConstraints supports the column drops in step
' 334, and SaveDataManagerTableStatus is an update-then-insert upsert.
Imports Ralvaria.Utilities
Imports System.Data.SQLite
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Models
Imports System.Data.Common
Imports DataManagerBase
Imports System.Text.RegularExpressions
Partial Module modDatabaseXPE
  ''' <summary>
  '''  the user_occupancy table to establish users current occupancy
  '''  Only corresponds to user changes, meaning that it does not track actual last seen / current zone, but instead rebuilds it from the last user change
  '''  The new behaviour tracks actual data for last seen and current zone.  With no modifications to the user_changes table
  ''' </summary>
  Private Function RunMigration313(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
    ' The function fails only on a failed statement, and only the result of the INSERT decides the
    ' return value once the column exists.
    Dim bSuccess As Boolean = False
    ' The result is not checked; the copy below assumes the table now exists.
    CreateTableIfNecessary("user_occupancy", sErr, conn, trans)
    Dim dt As DataTable = GetDataTableBySQL("SELECT TOP 1 * from USERS", conn, trans, sErr)
    ' Occupancy data can only be copied while users still carries the occupancy columns; without
    ' them there is nothing to rebuild, so the step reports success.
    If dt.Columns.Contains("current_zone_id") Then
      ' Emptying the table before copying means each user id appears once, even if the step runs
      ' again.
      Dim sSQL As String = "TRUNCATE TABLE user_occupancy"
      bSuccess = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
      sSQL = "INSERT INTO user_occupancy (id,external_id,external_data, current_zone_id,current_zone_timestamp,last_seen_reader_id,last_seen_timestamp,updated_at)
                          SELECT id,external_id,external_data, current_zone_id,current_zone_timestamp,last_seen_reader_id,last_seen_timestamp,NOW() FROM users WHERE deleted_at IS NULL "
      bSuccess = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
    Else
      bSuccess = True
    End If

    Return bSuccess
  End Function

#Region "From OLD APP"
  ''' <summary>
  ''' Rewrites json_settings for every live reader profile so the stored JSON matches what
  ''' ReaderProfileData now serializes. A row is written only when the new text differs from the
  ''' stored text. Profiles whose update fails or whose serialization is blank are collected by name
  ''' and reported together.
  ''' </summary>
  Private Function RunMigration319(ByVal conn As DbConnection,
                             ByVal trans As DbTransaction,
                             ByRef sErr As String) As Boolean
    Dim bRet As Boolean = True
    'Force update readerprofile json 
    Dim dt As DataTable = GetDataTableBySQL("SELECT * FROM reader_profiles WHERE deleted_at IS NULL", conn, trans, sErr)

    ' A failed read returns False, leaving sErr as the query helper set it.
    If dt Is Nothing Then
      Return False
    End If
    Dim sFailedReaderProfiles As String = ""
    For Each dr As DataRow In dt.Rows
      Dim p As New ReaderProfileData(dr)
      ' Reset for each row, so the failure check below looks at this profile only.
      bRet = True
      Dim sSerialized As String = p.SerializedJsonSettings
      ' Example: stored NULL becomes "" through NullToString, so any non-empty serialization
      ' triggers an update.
      If sSerialized <> NullToString(dr("json_settings"), "") Then
        Dim sSQL As String = "UPDATE reader_profiles SET updated_at=NOW(),json_settings=@json_settings WHERE id=@id"
        bRet = ExecuteNonQuery(sSQL,
               New List(Of DbParameter) From {
              NewDbParameter("json_settings", DbType.String, sSerialized, g_iConnType),
        NewDbParameter("id", DbType.Int32, p.id, g_iConnType)}, sErr, conn, trans) >= 0
      End If
      ' A blank serialization counts as a failure even when no UPDATE was run.
      If Not bRet OrElse String.IsNullOrWhiteSpace(sSerialized) Then
        sFailedReaderProfiles &= p.name & ","
      End If
    Next
    If sFailedReaderProfiles <> "" Then
      ' The list keeps its trailing comma, e.g. "Failed to update the following reader profiles:
      ' Lobby,Dock,".
      sErr = "Failed to update the following reader profiles: " & sFailedReaderProfiles
      bRet = False
    End If
    Return bRet
  End Function
  ''' <summary>
  ''' Sets the ShowFreedomReaderForm setting from the data: it becomes True only if at least one
  ''' live reader has a non-empty value in the IP column queried below. The step never fails.
  ''' </summary>
  Private Function RunMigration323(ByVal conn As DbConnection,
                             ByVal trans As DbTransaction,
                             ByRef sErr As String) As Boolean
    Dim bRet As Boolean = True
    Dim iCount As Integer = 0
    ' An exception from the count is swallowed, so iCount stays 0 and the form flag ends up False.
    Try
      iCount = ExecuteScalarQuery("SELECT COUNT(id) from readers where deleted_at IS NULL and freedom_ip IS NOT NULL and freedom_ip <> ''", "", conn, trans, sErr)
    Catch ex As Exception

    End Try
    If iCount > 0 Then
      g_Settings.ShowFreedomReaderForm = True
    Else
      g_Settings.ShowFreedomReaderForm = False
    End If
    Return bRet
  End Function
  ''' <summary>
  ''' Visits every table in the database and turns empty-string external_id and external_data values
  ''' into NULL wherever those columns exist. Failed tables are gathered into one error message.
  ''' </summary>
  Private Function RunMigration328(ByVal conn As DbConnection,
                             ByVal trans As DbTransaction,
                             ByRef sErr As String) As Boolean
    Dim bRet As Boolean = True
    Dim sFailedTables As String = ""
    Try
      ' INFORMATION_SCHEMA.TABLES lists every table, so the loop visits each table by name.
      Dim dt As DataTable = GetDataTableBySQL("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES", conn, trans, sErr)
      If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
        For Each dr As DataRow In dt.Rows
          Dim sTableName As String = NullToString(dr("TABLE_NAME"), "")
          ' TOP 0 returns no rows but still returns the column schema, which is all that
          ' Columns.Contains needs.
          Dim dt2 As DataTable = GetDataTableBySQL("SELECT TOP 0 * FROM " & sTableName, conn, trans, sErr)
          If dt2 IsNot Nothing Then
            Dim sSQL As String
            If dt2.Columns.Contains("external_id") Then
              sSQL = "UPDATE " & sTableName & " SET external_id = NULL WHERE external_ID = ''"
              ' The 300 passed to the helper is a longer command timeout for these full-table
              ' updates.
              bRet = ExecuteNonQuery(sSQL, sErr, conn, trans, 300) > -1
            End If
            If dt2.Columns.Contains("external_data") Then
              ' external_data is updated only while bRet is still True.
              If bRet Then
                sSQL = "UPDATE " & sTableName & " SET external_data = NULL WHERE external_data = ''"
                bRet = ExecuteNonQuery(sSQL, sErr, conn, trans, 300) > -1
              End If
            End If
          End If
          If Not bRet Then
            sFailedTables &= sTableName & ","
          End If
        Next
      End If

      If sFailedTables <> "" Then
        sErr = "Failed to update the following tables: " & sFailedTables
        bRet = False
      End If

    Catch ex As Exception
      bRet = False
      sErr = GetExceptionText(ex)
    End Try
    Return bRet
  End Function
  ''' <summary>
  ''' Adds a vehicle_id integer column (default 0) to badge_activities if it is missing. It runs on
  ''' a new connection it opens itself, not on the caller's, so its commit does not depend on the
  ''' caller's transaction.
  ''' </summary>
  Private Function RunMigration330(ByVal conn As DbConnection,
                             ByVal trans As DbTransaction,
                             ByRef sErr As String) As Boolean
    Dim bRet As Boolean = False
    Try
      '19 Nov 2021
      conn = NewDBConnection(g_sConn, DB_TYPES.UNKNOWN)
      conn.Open()
      ' Replaces the trans parameter locally; the caller's transaction is not used by this step.
      trans = conn.BeginTransaction

      Dim sSQLSelect As String = "SELECT TOP 0 * FROM badge_activities"
      Dim dt As DataTable = GetDataTableBySQL(sSQLSelect, conn, trans, sErr)
      dt = GetDataTableBySQL(sSQLSelect, conn, trans, sErr)
      If dt IsNot Nothing Then
        If Not dt.Columns.Contains("vehicle_id") Then
          Dim sSQL As String = "ALTER TABLE badge_activities ADD vehicle_id INTEGER DEFAULT 0"
          bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
        Else
          bRet = True
        End If
      Else
        bRet = False
      End If
      ' Returning from inside Try still runs Finally, which commits or rolls back based on bRet
      ' and then closes the connection.
      Return bRet
    Catch ex As Exception
      bRet = False
      sErr = ex.Message
      Return False
    Finally
      ' Commit happens only here, so any False result or exception leaves badge_activities
      ' unchanged.
      If trans IsNot Nothing Then
        If bRet Then
          trans.Commit()
        Else
          trans.Rollback()
        End If
      End If
      If trans IsNot Nothing Then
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
    Return bRet
  End Function
  ''' <summary>
  ''' Converts the stored timestamp display format from one fixed month/day 12-hour pattern to the
  ''' current culture's short date plus long time. Any other value the user chose is left alone.
  ''' </summary>
  Private Function RunMigration332(ByVal conn As DbConnection,
                             ByVal trans As DbTransaction,
                             ByRef sErr As String) As Boolean
    Dim bRet As Boolean = True
    Try
      ' Only this exact string is replaced. Under en-US the result is "M/d/yyyy h:mm:ss tt".
      If g_Settings.TimestampDisplayFormat = "MM/dd hh:mm:ss tt" Then
        g_Settings.TimestampDisplayFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
      End If
    Catch ex As Exception
      bRet = False
      sErr = GetExceptionText(ex)
    End Try
    Return bRet
  End Function
  '28 Sep 2022
  Private Function RunMigration334(ByVal conn As DbConnection,
                                  ByVal trans As DbTransaction,
                                  ByRef sErr As String) As Boolean
    Dim bRet As Boolean = True
    Try
      conn = NewDBConnection(g_sConn, DB_TYPES.UNKNOWN)
      conn.Open()
      trans = conn.BeginTransaction

      Dim dt As DataTable = GetDataTableBySQL("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES", conn, trans, sErr)
      ' An empty table list is treated as a failure, which rolls back.
      If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
        For Each dr As DataRow In dt.Rows
          Dim sTableName As String = NullToString(dr("TABLE_NAME"), "")
          Dim dt2 As DataTable = GetDataTableBySQL("SELECT TOP 0 * FROM " & sTableName, conn, trans, sErr)
          If dt2 IsNot Nothing Then
            Dim sSQL As String
            ' Every drop is guarded by bRet, so after the first failure the remaining columns and
            ' tables are skipped, and the whole batch rolls back.
            If bRet AndAlso dt2.Columns.Contains("application_id") Then
              ' The column's default constraint must be removed first; SQL Server rejects DROP
              ' COLUMN while a default constraint is attached to the column.
              bRet = RemoveColumnConstraints(sTableName, "application_id", conn, trans, sErr)
              If bRet Then
                sSQL = "ALTER TABLE " & sTableName & " DROP COLUMN application_id"
                bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) > -1
              End If
            End If
            If bRet AndAlso dt2.Columns.Contains("record_dirty") Then
              bRet = RemoveColumnConstraints(sTableName, "record_dirty", conn, trans, sErr)
              If bRet Then
                sSQL = "ALTER TABLE " & sTableName & " DROP COLUMN record_dirty"
                bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) > -1
              End If
            End If
            If bRet AndAlso dt2.Columns.Contains("record_created") Then
              bRet = RemoveColumnConstraints(sTableName, "record_created", conn, trans, sErr)
              If bRet Then
                sSQL = "ALTER TABLE " & sTableName & " DROP COLUMN record_created"
                bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) > -1
              End If
            End If
          End If

        Next
      Else
        bRet = False
      End If
      If bRet Then
        trans.Commit()
      Else
        trans.Rollback()
      End If
    Catch ex As Exception
      ' Rolls back whatever was done before the exception, so no partial column drops are kept.
      If trans IsNot Nothing Then
        trans.Rollback()
      End If
      sErr = ex.Message
      bRet = False
    Finally
      If trans IsNot Nothing Then
        trans.Dispose()
        trans = Nothing
      End If
      If conn IsNot Nothing AndAlso conn.State <> ConnectionState.Closed Then
        conn.Close()
        conn.Dispose()
        conn = Nothing
      End If
    End Try
    Return bRet
  End Function
  ''' <summary>
  ''' Moves accounts and roles into the new logins, user_profiles and logins_ntids tables, drops
  ''' users_ntids, then renames the old role-based columns in users, reader_profiles and udfs. It
  ''' opens and owns a connection only when none is passed in; otherwise all work joins the caller's
  ''' transaction and the caller decides whether to commit.
  ''' </summary>
  Private Function RunMigration335(ByVal conn As DbConnection,
                                ByVal trans As DbTransaction,
                                ByRef sErr As String) As Boolean
    Dim bRet As Boolean = True, bAlertsOnPanic As Boolean = False, bOwnConn As Boolean = False
    Try
      'Create logins, user_profiles and logins_ntids tables

      If conn Is Nothing Then
        bOwnConn = True
        conn = NewDBConnection(g_sConn, DB_TYPES.UNKNOWN)
        conn.Open()
        trans = conn.BeginTransaction
      End If

      If bRet Then
        bRet = CreateTableIfNecessary("logins", sErr, conn, trans)
      End If
      If bRet Then
        bRet = CreateTableIfNecessary("user_profiles", sErr, conn, trans)
      End If
      If bRet Then
        bRet = CreateTableIfNecessary("logins_ntids", sErr, conn, trans)
      End If
      Dim dt As DataTable = GetDataTableBySQL("SELECT TOP 0 * FROM users", conn, trans, sErr)
      If dt IsNot Nothing Then
        ' alerts_on_panic is optional in older schemas, so the email-only insert below adds it to
        ' its SQL only if the column exists.
        bAlertsOnPanic = dt.Columns.Contains("alerts_on_panic")
      End If

      ' Login migration runs only while users still has the credential columns; otherwise both
      ' inserts are skipped.
      If dt.Columns.Contains("login") AndAlso dt.Columns.Contains("crypted_password") AndAlso dt.Columns.Contains("salt") Then
        'Migrate all user logins into new logins table
        '-filter out: No login value
        Dim sSQL As String = "INSERT INTO logins (username,email,password,salt,encryption_method,role_id,approved_by,user_added,user_id,added_from,is_denied,is_revoked,pw_creation_date,created_at,updated_at,deleted_at)
                          SELECT login,email,crypted_password,salt,0,role_id,-1,1,id,'Central User', 0, 0, NOW(),NOW(),NOW(), NULL FROM users WHERE login IS NOT NULL AND login <> '' AND deleted_at IS NULL"
        If bRet Then
          bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
        End If

        'Migrate all users Email addresses only info into the new logins table
        '-filter out: No login value AND no email value AND  (NO alerts_on_muster AND NO alerts_on_rfid AND NO alerts_on_data_manager)
        '..this will have a user_id of -1 because could be muliple users with that email address
        '..hard code salt and encryption_method
        '..Group by email field, returning the ANY user_id, ANY role id

        sSQL = "
        INSERT INTO logins (username,email,password,salt,encryption_method,role_id,approved_by,user_added,user_id,added_from,is_denied,is_revoked,pw_creation_date,alerts_on_muster, alerts_on_rfid, alerts_on_panic, alerts_on_data_manager,created_at,updated_at,deleted_at)
        SELECT email,email,NULL,NULL,0,
        CASE 
            WHEN COUNT(*) = 1 THEN MAX(role_id)
            ELSE 2    
        END AS role_id,
        -1,1,
        CASE 
            WHEN COUNT(*) = 1 THEN MAX(id)
            ELSE -1                          
        END AS user_id, 
        'Central User', 0, 1, NOW(), 
	      CAST(MAX(CAST(alerts_on_muster AS INT)) AS BIT) AS alerts_on_muster,
        CAST(MAX(CAST(alerts_on_rfid AS INT)) AS BIT) AS alerts_on_rfid," &
          If(bAlertsOnPanic, "CAST(MAX(CAST(alerts_on_panic AS INT)) AS BIT) AS alerts_on_panic,", "0 as alerts_on_panic,") &
  "CAST(MAX(CAST(alerts_on_data_manager AS INT)) AS BIT) AS alerts_on_data_manager,
	      GETDATE(),
	      GETDATE(),
	      null
        FROM users
        WHERE (login IS NULL OR login = '') AND (email IS NOT NULL AND email <> '') AND (alerts_on_muster <> 0 OR alerts_on_rfid <> 0" &
           If(bAlertsOnPanic, " OR alerts_on_panic <> 0", "") &
           " OR alerts_on_data_manager <> 0)
        GROUP BY email;
      "
        If bRet Then
          bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
        End If
      End If


      'Migrate all Roles data into new profiles table
      '-filter out any deleted
      If bRet Then
        ' Roles move into user_profiles only if roles still has the two columns being copied.
        Dim dt2 As DataTable = GetDataTableBySQL("SELECT TOP 0 * FROM roles", conn, trans, sErr)
        If dt2.Columns.Contains("badge_layout_id") AndAlso dt2.Columns.Contains("can_login_handheld") Then
          Dim sSQLIden As String
          If bRet Then
            ' IDENTITY_INSERT lets the insert keep each role's id as the profile id, so existing
            ' role_id references still match.
            sSQLIden = "SET IDENTITY_INSERT user_profiles ON"
            bRet = ExecuteNonQuery(sSQLIden, sErr, conn, trans) >= 0
          End If
          Dim sSQL As String = "INSERT INTO user_profiles (id,name,badge_layout_id,can_login_handheld, created_at,updated_at,deleted_at)
          Select id,name,badge_layout_id,can_login_handheld, NOW(),NOW(), NULL FROM roles WHERE deleted_at IS NULL"

          If bRet Then
            bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
          End If
          ' Turned OFF whether or not the insert succeeded, and its result is ignored, so it does
          ' not change bRet.
          sSQLIden = "SET IDENTITY_INSERT user_profiles OFF"
          ExecuteNonQuery(sSQLIden, sErr, conn, trans)
        End If
      End If


      'Migrate logins_ntids from  users_ntids
      'Filter out
      'No NTID field
      'DELETED NTIDs
      'Remove table if it exists
      Dim drTables As DataRowCollection = GetDataRowsBySQL(String.Format("SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = N'{0}'", "users_ntids"), conn, trans, sErr, -1)
      ' users_ntids rows are tied to their new login by joining on logins.user_id. Users grouped
      ' under user_id -1 therefore get no NTID rows.
      If drTables.Count > 0 Then
        Dim sSQL As String = "INSERT INTO logins_ntids (login_id,ntid,sid,updated_at,created_at)
        SELECT logins.id,ntid,sid,NOW(),NOW() FROM users_ntids 
        INNER JOIN logins ON logins.user_id = users_ntids.user_id
        WHERE ntid IS NOT NULL AND ntid <> '' AND users_ntids.deleted_at IS NULL;"
        If bRet Then
          bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
        End If
      End If
      ' On SQLite the drop always runs with IF EXISTS and its result is ignored. On other
      ' databases the table is dropped only if it existed and all earlier steps succeeded, and a
      ' failed drop fails the step.
      If g_iConnType = DB_TYPES.SQLITE Then
        'Don't run for SQLITE (old table missing in field apps)
        Dim sSQL As String = "DROP TABLE IF EXISTS users_ntids"
        ExecuteNonQuery(sSQL, sErr, conn, trans)
      Else
        If bRet AndAlso drTables.Count > 0 Then
          Dim sSQL As String = "DROP TABLE users_ntids"
          If ExecuteNonQuery(sSQL, sErr, conn, trans) < 0 Then
            bRet = False
          End If
        End If
      End If

      'Migrate the other tables that contain fields with old naming conventions
      'Users table
      'DONE
      'reader_profiles table
      '....columns: visitor_role_id
      'DONE
      'udfs table
      'udfs.role_ids - e.g. -1,-17 (model level only)
      'DONE

      'Please be aware that there are lots of columns in these and other tables that reference the role_id and user_id that are not directly migrate-able to the new data structure like the 
      'EVERY SINGLE table with  a user_added #:  Likely just set to 1 in all cases (Change user value to 1)

      Dim d As New Dictionary(Of String, String) From {{"user_profile_id", "role_id"}}
      Dim dVP As New Dictionary(Of String, String) From {{"visitor_profile_id", "visitor_role_id"}}
      Dim dUDF As New Dictionary(Of String, String) From {{"user_profile_ids", "role_ids"}}
      If bRet Then
        bRet = CreateTableIfNecessary("users", sErr, conn, trans, d)
      End If
      If bRet Then
        bRet = CreateTableIfNecessary("reader_profiles", sErr, conn, trans, dVP)
      End If
      If bRet Then
        bRet = CreateTableIfNecessary("udfs", sErr, conn, trans, dUDF)
      End If

      'DONE:
      'roles => user_profiles (is_system_user_type = people/visitor/conractor)
      'user_profile_visibility_profiles => user_profile_reader_profiles
    Catch ex As Exception
      bRet = False
      sErr = ex.Message
    Finally
      ' With a caller-supplied connection nothing is committed, rolled back or disposed here; the
      ' result is only returned.
      If bOwnConn AndAlso trans IsNot Nothing Then
        If bRet Then
          trans.Commit()
        Else
          trans.Rollback()
        End If
      End If
      If bOwnConn AndAlso trans IsNot Nothing Then
        trans.Dispose()
        trans = Nothing
      End If
      If bOwnConn AndAlso conn IsNot Nothing Then
        If conn.State = ConnectionState.Open Then
          conn.Close()
        End If
        conn.Dispose()
        conn = Nothing
      End If
    End Try
    Return bRet
  End Function
  '(FROM OLD APP)
  Private Function RunMigration337(ByVal conn As DbConnection,
                               ByVal trans As DbTransaction,
                               ByRef sErr As String) As Boolean
    Dim bRet As Boolean = True
    Try
      conn = NewDBConnection(g_sConn, DB_TYPES.UNKNOWN)
      conn.Open()
      trans = conn.BeginTransaction

      If bRet Then
        Dim sSQLSelect As String = "SELECT TOP 1 * FROM user_profiles"
        ' TOP 1 is enough to read the column schema; the table may be empty.
        Dim dt As DataTable = GetDataTableBySQL(sSQLSelect, conn, trans, sErr)
        Dim sSQL As String
        If dt IsNot Nothing Then
          If Not dt.Columns.Contains("is_handheld_admin") Then
            If bRet Then
              sSQL = "ALTER TABLE user_profiles ADD is_handheld_admin BIT DEFAULT 0 NOT NULL"
              bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
            End If
          End If
        Else
          bRet = False
        End If

        If bRet Then
          ' The schema is read again so the UPDATE runs only once the column is confirmed to exist
          ' after the ALTER.
          dt = GetDataTableBySQL(sSQLSelect, conn, trans, sErr)
          If dt IsNot Nothing Then
            If dt.Columns.Contains("is_handheld_admin") Then
              If bRet Then
                sSQL = "UPDATE user_profiles SET is_handheld_admin = 1, updated_at = NOW() WHERE id = 1"
                bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) >= 0
              End If
            End If
          Else
            bRet = False
          End If
        End If
      Else
        'Something failed in the above
        bRet = False
      End If

      If bRet Then
        trans.Commit()
      Else
        trans.Rollback()
      End If
      ' The transaction is disposed and set to Nothing after commit or rollback, so the rollback
      ' in Finally runs only when an exception left it open.
      trans.Dispose()
      trans = Nothing
    Catch ex As Exception
      bRet = False
      sErr = ex.Message
    Finally
      If trans IsNot Nothing Then
        trans.Rollback()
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
    Return bRet
  End Function
#End Region
  ''' <summary>
  ''' Stores a name/value pair for one data manager GUID as an upsert: UPDATE first, then INSERT
  ''' only if the UPDATE changed no rows. Returns False only when that INSERT reports a negative
  ''' count.
  ''' </summary>
  Public Function SaveDataManagerTableStatus(ByVal sKey As String, sValue As String, DMGUid As Guid, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
    Dim bRet As Boolean = True
    Dim dbParams As New List(Of System.Data.Common.DbParameter)
    dbParams.Add(NewDbParameter("name", DbType.String, sKey, g_iConnType))
    dbParams.Add(NewDbParameter("value", DbType.String, sValue, g_iConnType))
    dbParams.Add(NewDbParameter("dm_guid", DbType.Guid, DMGUid, g_iConnType))
    Dim sql = "UPDATE datamanager_table_states SET value=@value where name=@name and dm_guid=@dm_guid"
    Dim lRows = ExecuteNonQuery(sql, dbParams, sErr, conn, trans)
    ' Zero rows means no row exists yet for this name and GUID. A negative result from a failed
    ' UPDATE also leads to the INSERT attempt.
    If lRows <= 0 Then
      ' A new parameter list is built for the second command instead of reusing the one already
      ' passed to the UPDATE.
      dbParams = New List(Of System.Data.Common.DbParameter)
      dbParams.Add(NewDbParameter("name", DbType.String, sKey, g_iConnType))
      dbParams.Add(NewDbParameter("value", DbType.String, sValue, g_iConnType))
      dbParams.Add(NewDbParameter("dm_guid", DbType.Guid, DMGUid, g_iConnType))
      sql = "INSERT INTO datamanager_table_states (name, value,dm_guid) VALUES (@name,@value,@dm_guid)"
      lRows = ExecuteNonQuery(sql, dbParams, sErr, conn, trans)
      If lRows < 0 Then
        bRet = False
      End If
    End If
    Return bRet
  End Function

  Private Function MigrationXXX() As Boolean
    Return False
  End Function
  Private Function RunMigrationXXX(ByVal conn As DbConnection,
                                  ByVal trans As DbTransaction,
                                  ByRef sErr As String) As Boolean

    Return executeDbFunction(AddressOf MigrationXXX, True)
  End Function
  ''' <summary>
  ''' Remove a constraint from SQL so that an column/constraint can be removed
  ''' </summary>
  ''' <param name="sTable">table name</param>
  ''' <param name="sCol">Column name associated with the constraint</param>
  Private Function RemoveColumnConstraints(sTable As String, sCol As String, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean

    Dim bRet As Boolean = True
    ' Table and column names are concatenated into the SQL text, so they must be plain identifiers
    ' without quotes.
    Dim dt As DataTable = GetDataTableBySQL("SELECT name FROM SYS.default_constraints
                               WHERE parent_object_id = OBJECT_ID('" & sTable & "')
                               AND parent_column_id=(SELECT column_id FROM sys.columns 
                               WHERE name = N'" & sCol & "' AND object_id=OBJECT_ID(N'" & sTable & "'))", conn, trans, sErr)
    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
      Dim sConst As String = NullToString(dt.Rows(0)("name"), "")
      If sConst <> "" Then
        Dim sSQL As String = "ALTER TABLE " & sTable & " DROP CONSTRAINT " & sConst
        bRet = ExecuteNonQuery(sSQL, sErr, conn, trans) > -1
      End If
    End If
    Return bRet
  End Function
  ''' <summary>
  ''' Returns the external field name that a numbered UDF had under a previous data manager type, or
  ''' an empty string when that type and number have no mapping. Example: under the Memo branch, 3
  ''' gives "Memo3" and 6 gives ""; the UserInfo branch maps every number, e.g. 7 to "UserInfo7".
  ''' </summary>
  Private Function GetExternalNameFromUDF(ByVal iPreviousDMType As DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE, iUDFNumber As Integer) As String
    Dim sFieldName As String = ""
    Select Case iPreviousDMType
      Case DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.CSV
        If iUDFNumber = 1 Then
          sFieldName = "department"
        End If
      Case DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.EASYSTAFF
        If iUDFNumber = 5 Then
          sFieldName = "InnometriksFieldToMap"
        End If
      Case DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.INSOFT_USER_TABLE
        sFieldName = "UserInfo" & iUDFNumber
      Case DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.KONECTA_DATABASE
        If iUDFNumber <= 5 Then
          sFieldName = "Memo" & iUDFNumber
        End If
      Case DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.LDAP
        If iUDFNumber = 10 Then
          sFieldName = "allowed"
        End If
      Case DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.MANUAL
        If iUDFNumber = 4 Then
          sFieldName = "WatchListField"
        End If
      Case DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.XPRESS
        If iUDFNumber <= 5 Then
          sFieldName = "UDF" & iUDFNumber
        End If
    End Select
    Return sFieldName
  End Function

End Module
