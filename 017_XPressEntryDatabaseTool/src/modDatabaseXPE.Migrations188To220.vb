' Runs database migrations 188 through 220, each a private function that takes a connection, a
' transaction and a ByRef error string and returns True on success. Each migration first shows its
' number on the splash screen, then creates or alters tables, drops views or tables, adds a SQL
' Server function, or rewrites stored settings. Three helpers read the data manager type and read
' and write a Base64-serialized Hashtable of data manager mappings in the settings table;
' migrations 193 and 210 use them. Most migrations work on the caller's connection and
' transaction, but 214 opens and commits its own, and 195, 209 and 220 run some statements through
' overloads that take no caller transaction.
Imports System.Data.Common
Imports DataManagerBase.modDataManagerEnums
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models
Imports Ralvaria.RFID
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.modGeneral
Imports Ralvaria.Utilities.Logging
Imports XPressEntry.Models

Partial Module modDatabaseXPE
    ''' <summary>
    ''' Makes sure the settings table exists, reloads the global g_Settings from a new cDb on the
    ''' global connection string, and scales both email timing values down by 1000 when
    ''' SendEmailIfNotSeen is above 10000. The threshold makes a second run harmless: 30000 becomes
    ''' 30, which no longer passes the check. If the table check fails, the settings are still
    ''' reloaded and the result stays False.
    ''' </summary>
    Private Function RunMigration188(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 188")
        Dim bResult As Boolean = True
        Try
            bResult = CreateTableIfNecessary("settings", sErr, conn, trans)
            g_Settings = New cProgramSettings(New cDb(g_sConn, cDb.GetDbConnNameType(g_iConnType)))
            If (g_Settings IsNot Nothing) Then
                If (g_Settings.SendEmailIfNotSeen > 10000) Then
                    ' CInt on the Double quotient uses banker's rounding, so 1500 becomes 2 and
                    ' 2500 also becomes 2.
                    g_Settings.MaxTimeToHoldEmail = CInt(g_Settings.MaxTimeToHoldEmail / 1000)
                    g_Settings.SendEmailIfNotSeen = CInt(g_Settings.SendEmailIfNotSeen / 1000)
                End If
            End If
        Catch ex As Exception
            bResult = False
            sErr = GetExceptionText(ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Only when the stored data manager type is BerlinerWHDB, rewrites the %EXTERNAL_DATA% token
    ''' to %FACILITY_CODE% in two entries of the saved mapping table and writes the table back.
    ''' </summary>
    Private Function RunMigration193(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 193")
        Dim bResult As Boolean = True
        Try
            bResult = CreateTableIfNecessary("settings", sErr, conn, trans)
            g_Settings = New cProgramSettings(New cDb(g_sConn, cDb.GetDbConnNameType(g_iConnType)))
            ' A missing or unparseable setting yields type 0, which does not take the BerlinerWHDB
            ' branch.
            Dim dmType As DATAMANAGER_TYPE = LoadDMTypeFromSetting(conn, trans)
            '' clean up data manager badge field to insert if it uses %EXTERNAL_DATA%
            If (g_Settings IsNot Nothing) Then
                If (dmType = DATAMANAGER_TYPE.BerlinerWHDB) Then
                    Dim ht As Hashtable = GetOldDataManagerSetting(conn, trans)
                    ' An empty Hashtable means no mapping is stored, so nothing is written back.
                    If ht IsNot Nothing AndAlso ht.Count > 0 Then
                        If ht.ContainsKey("BadgeFieldToInsert") Then
                            Dim badgeFieldToInsert As String = ht("BadgeFieldToInsert").ToString()
                            ' Replace changes every occurrence, so "A%EXTERNAL_DATA%B" becomes
                            ' "A%FACILITY_CODE%B". A string without the token is left unchanged.
                            badgeFieldToInsert = badgeFieldToInsert.Replace("%EXTERNAL_DATA%", "%FACILITY_CODE%")
                            ht("BadgeFieldToInsert") = badgeFieldToInsert
                        End If
                        If ht.ContainsKey("CustomerCodeToInsert") Then
                            Dim customerCodeToInsert As String = ht("CustomerCodeToInsert").ToString()
                            customerCodeToInsert = customerCodeToInsert.Replace("%EXTERNAL_DATA%", "%FACILITY_CODE%")
                            ht("CustomerCodeToInsert") = customerCodeToInsert
                        End If
                        ' The whole table is serialized again even when neither key was present.
                        ' The result of the write is reported only through sErr.
                        SetOldDataManagerSetting(ht, conn, trans, sErr)
                    End If
                End If
            End If
        Catch ex As Exception
            bResult = False
            sErr = GetExceptionText(ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' This overload runs without the caller's connection or transaction, and the migration returns
    ''' True whatever the drop does.
    ''' </summary>
    Private Function RunMigration195(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 195")
        '' For SQLite ONLY. We are converting badge_invalid IDs to strings, and this view does not work
        If (g_iConnType = DB_TYPES.SQLITE3) Then
            Dim sql As String = "DROP VIEW IF EXISTS badge_activity_collater"
            ExecuteNonQuery(sql)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drops the rooms table. SQLite can use IF EXISTS directly; other engines first look the table
    ''' up in INFORMATION_SCHEMA.TABLES so that DROP TABLE runs only when the table is present.
    ''' </summary>
    Private Function RunMigration198(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 198")
        Dim bResults As Boolean = True
        Try
            '' In truth, we should drop the "rooms" table, and create a fresh one. Just the same, dropping the table
            '' will be sufficient. 
            If g_iConnType = DB_TYPES.SQLITE3 Then
                Dim sql As String = "DROP TABLE IF EXISTS rooms"
                ' The SQLite branch ignores the return value, so only an exception marks this path
                ' as failed.
                ExecuteNonQuery(sql, sErr, conn, trans)
            Else
                Dim dtTables = GetDataRowsBySQL(String.Format("SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = N'{0}'", "rooms"), conn, trans, sErr)
                If dtTables.Count > 0 Then
                    Dim sql As String = "DROP TABLE rooms"
                    ' A negative affected-row count from ExecuteNonQuery is treated as failure.
                    If ExecuteNonQuery(sql, sErr, conn, trans) < 0 Then
                        bResults = False
                    End If
                End If
            End If
        Catch ex As Exception
            bResults = False
            sErr = GetExceptionText(ex)
        End Try
        Return bResults
    End Function

    Private Function RunMigration205(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 205")
        Dim bResults As Boolean = True
        Try
            If g_iConnType = DB_TYPES.MSSQL Then
                '' Add the UDF-RANGE-DATE function to MS Sql
                Dim dt = GetDataTableBySQL("SELECT * From sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[udf-Range-Date]') AND type IN ( N'FN', N'IF', N'TF', N'FS', N'FT' )", conn, trans, sErr)
                ' Creation happens only when the lookup succeeded and found no row, so a failed
                ' lookup leaves the function uncreated.
                If dt IsNot Nothing AndAlso dt.Rows.Count = 0 Then
                    ' cte0 computes the count M = 1 + DateDiff/@Incr. cte1 holds ten rows, and
                    ' cte2 cross-joins eight copies of it, up to 10^8 rows, keeping the first M
                    ' row numbers. cte3 adds row 0 at @R1 plus N*@Incr steps, and the final filter
                    ' drops values past @R2. Example: @R2 two days after @R1, 'DD', @Incr 1 gives
                    ' M=3 and candidates at offsets 0 to 3; the 3-day value is dropped, leaving
                    ' RetSeq 1 to 3. CREATE FUNCTION must be the only statement in its batch, so
                    ' it is sent alone.
                    Dim strSQL As String = "CREATE Function [dbo].[udf-Range-Date] (@R1 datetime,@R2 datetime,@Part varchar(10),@Incr int) Returns Table Return (" &
                    "     with cte0(M)   As (Select 1+Case @Part When 'YY' then DateDiff(YY,@R1,@R2)/@Incr " &
                    "When 'QQ' then DateDiff(QQ,@R1,@R2)/@Incr " &
                    "When 'MM' then DateDiff(MM,@R1,@R2)/@Incr " &
                    "When 'WK' then DateDiff(WK,@R1,@R2)/@Incr " &
                    "When 'DD' then DateDiff(DD,@R1,@R2)/@Incr " &
                    "When 'HH' then DateDiff(HH,@R1,@R2)/@Incr " &
                    "When 'MI' then DateDiff(MI,@R1,@R2)/@Incr " &
                    "When 'SS' then DateDiff(SS,@R1,@R2)/@Incr End)," &
                    "          cte1(N)   As (Select 1 From (Values(1),(1),(1),(1),(1),(1),(1),(1),(1),(1)) N(N))," &
                    "          cte2(N)   As (Select Top (Select M from cte0) Row_Number() over (Order By (Select NULL)) From cte1 a, cte1 b, cte1 c, cte1 d, cte1 e, cte1 f, cte1 g, cte1 h )," &
                    "          cte3(N, D) As (Select 0,@R1 Union All Select N,Case @Part When 'YY' then DateAdd(YY, N*@Incr, @R1) " &
                    "When 'QQ' then DateAdd(QQ, N*@Incr, @R1) " &
                    "When 'MM' then DateAdd(MM, N*@Incr, @R1) " &
                    "When 'WK' then DateAdd(WK, N*@Incr, @R1) " &
                    "When 'DD' then DateAdd(DD, N*@Incr, @R1) " &
                    "When 'HH' then DateAdd(HH, N*@Incr, @R1) " &
                    "When 'MI' then DateAdd(MI, N*@Incr, @R1) " &
                    "When 'SS' then DateAdd(SS, N*@Incr, @R1) End From cte2 ) " & vbCrLf &
                    "    Select RetSeq = N + 1           ,RetVal = D       From cte3, cte0      Where D <=@R2 ); "
                    If ExecuteNonQuery(strSQL, sErr, conn, trans) < 0 Then
                        bResults = False
                    End If
                End If
            End If
        Catch ex As Exception
            bResults = False
            sErr = GetExceptionText(ex)
        End Try
        Return bResults
    End Function

    ''' <summary>
    ''' Creates badge_invalid_statuses and seeds it with one row for each distinct non-empty invalid
    ''' value found in badges. Each value is passed as a parameter, and the loop stops at the first
    ''' failed insert.
    ''' </summary>
    Private Function RunMigration206(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 206")
        Dim bResults As Boolean = True
        Try
            bResults = CreateTableIfNecessary("badge_invalid_statuses", sErr, conn, trans)
            If (bResults) Then
                ' Since badge_invalid is a string, populate the new badge_invalid_statuses with the distinct badge_invalid strings from the badges table
                Dim sql As String = "SELECT DISTINCT invalid from badges WHERE invalid <> ''"
                Dim dt As DataTable = GetDataTableBySQL(sql, conn, trans, sErr)
                If dt IsNot Nothing Then
                    For Each dr As DataRow In dt.Rows
                        Dim sInsert As String = ""
                        Dim params As New List(Of DbParameter)
                        params.Add(NewDbParameter("name", DbType.String, dr("invalid")))
                        ' The timestamp function differs by engine: GETUTCDATE on SQL Server,
                        ' NOW() in the SQLite statement.
                        If g_iConnType = DB_TYPES.MSSQL Then
                            sInsert = "INSERT INTO badge_invalid_statuses (name,created_at,updated_at) VALUES(@name,GETUTCDATE(),GETUTCDATE());"
                        ElseIf g_iConnType = DB_TYPES.SQLITE3 Then
                            sInsert = "INSERT INTO badge_invalid_statuses (name,created_at,updated_at) VALUES(@name,NOW(),NOW());"
                        End If
                        If ExecuteNonQuery(sInsert, params, sErr, conn, trans) < 0 Then
                            bResults = False
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            bResults = False
            sErr = GetExceptionText(ex)
        End Try
        Return bResults
    End Function

    ''' <summary>
    ''' On SQLite only, drops the id_works_badges view. The statement runs on the given connection
    ''' without the transaction.
    ''' </summary>
    Private Function RunMigration207(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 207")
        Dim bResult As Boolean = True
        '' for SQLITE ONLY
        If (g_iConnType = DB_TYPES.SQLITE3) Then
            Try
                Dim sql As String = "DROP VIEW IF EXISTS id_works_badges"
                If ExecuteNonQuery(sql, sErr, conn) < 0 Then
                    bResult = False
                End If
            Catch ex As Exception
                bResult = False
                sErr = GetExceptionText(ex)
            End Try
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Makes sure the readers table exists, then stamps every reader with this machine's local time
    ''' zone Id. Errors are written to the database log instead of being returned, so the migration
    ''' always reports success.
    ''' </summary>
    Private Function RunMigration209(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 209")
        Try
            CreateTableIfNecessary("readers", sErr, conn, trans)
            Dim params As New List(Of DbParameter)
            params.Add(NewDbParameter("timezone_info", DbType.String, TimeZoneInfo.Local.Id))
            Dim sql As String = "UPDATE readers set timezone_info=@timezone_info"
            Dim sUpdateErr As String = ""
            ' This runs with no connection or transaction and its own error string, so a failed
            ' update never reaches sErr.
            ExecuteNonQuery(sql, params, sUpdateErr, Nothing, Nothing)
        Catch ex As Exception
            DatabaseLogger.AddToDatabaseLog("Error in RunMigration209:" & GetExceptionText(ex), LOG_TYPE.ERROR_, LOG_SOURCE.DATABASE)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads the value column of the settings row named data_manager_type. A missing or empty
    ''' value, or one TryParse rejects (for example "abc"), gives 0; "5" gives 5. CType does not
    ''' check that the number is a defined enum member.
    ''' </summary>
    Private Function LoadDMTypeFromSetting(ByVal conn As DbConnection, ByVal trans As DbTransaction) As DATAMANAGER_TYPE
        Dim nType As Int32 = 0
        Dim sVal As String = GetFieldFromField("data_manager_type", "settings", "value", False, conn, trans)
        If Not String.IsNullOrEmpty(sVal) Then
            ' first get type from settings
            Int32.TryParse(sVal, nType)
        End If
        Return CType(nType, DATAMANAGER_TYPE)
    End Function

    ''' <summary>
    ''' Returns an empty Hashtable when the data_manager_mapping setting is missing or empty.
    ''' Otherwise the Base64 payload is deserialized and cast, and CType throws if the payload is
    ''' not a Hashtable.
    ''' </summary>
    Private Function GetOldDataManagerSetting(ByVal conn As DbConnection, ByVal trans As DbTransaction) As Hashtable
        Dim retHT As New Hashtable
        Dim sVal As String = GetFieldFromField("data_manager_mapping", "settings", "value", "", conn, trans)
        If Not String.IsNullOrEmpty(sVal) Then
            retHT = CType(DeSerializeDataFromB64(sVal), Hashtable)
        End If
        Return retHT
    End Function

    ''' <summary>
    ''' Serializes the table back to Base64 and updates the existing data_manager_mapping row.
    ''' Because this is an UPDATE only, nothing is stored when that row does not exist yet.
    ''' </summary>
    Private Sub SetOldDataManagerSetting(ByVal ht As Hashtable, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String)
        Dim sVal As String = SerializeDatatoB64(ht)
        Dim params As New List(Of DbParameter)
        params.Add(NewDbParameter("name", DbType.String, "data_manager_mapping"))
        params.Add(NewDbParameter("value", DbType.String, sVal))
        Dim sUpdate As String = "UPDATE settings set value=@value where name=@name"
        ExecuteNonQuery(sUpdate, params, sErr, conn, trans)
    End Sub

    ''' <summary>
    ''' Copies separate data manager sync settings into the mapping table under dm_-prefixed keys,
    ''' but only when a mapping already has entries. Frequencies are trimmed strings; watch_tables
    ''' defaults to True, no_synchronous_syncs to False and default_role to -1. This call is not
    ''' inside a Try, and the migration returns True whether or not the write succeeds.
    ''' </summary>
    Private Function RunMigration210(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 210")
        Dim ht As Hashtable = GetOldDataManagerSetting(conn, trans)
        If ht.Keys.Count > 0 Then
            ht("dm_full_sync_frequency") = NullToString(LoadSetting("data_manager_update_frequency", ""), "").Trim
            ht("dm_partial_sync_frequency") = NullToString(LoadSetting("data_manager_partial_update_frequency", ""), "").Trim
            ht("dm_occupancy_sync_frequency") = NullToString(LoadSetting("data_manager_occupancy_update_frequency", ""), "").Trim
            ht("dm_activity_sync_frequency") = NullToString(LoadSetting("data_manager_activity_update_frequency", ""), "").Trim
            ht("dm_watch_tables") = NullToBool(LoadSetting("data_manager_watch_tables", True), True)
            ht("dm_no_synchronous_syncs") = NullToBool(LoadSetting("no_synchronous_syncs", False), False)
            ht("dm_default_role") = NullToInteger(LoadSetting("dm_default_role", -1), -1)
            SetOldDataManagerSetting(ht, conn, trans, sErr)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Ignores the passed connection and transaction and opens its own on g_sConn, so its changes
    ''' commit or roll back independently of the caller's transaction. Reassigning the ByVal
    ''' parameters does not affect the caller's objects. It rebuilds client_settings from every role
    ''' that is not deleted and links each role back by name.
    ''' </summary>
    Private Function RunMigration214(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bResult As Boolean = False
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 214")
        Try
            conn = NewDBConnection(g_sConn)
            conn.Open()
            trans = conn.BeginTransaction()
            bResult = CreateTableIfNecessary("client_settings", sErr, conn, trans)
            ' This result overwrites the one from client_settings, so only the delete's result
            ' gates the later steps.
            bResult = CreateTableIfNecessary("roles", sErr, conn, trans)
            Dim sql As String = "delete from client_settings"
            bResult = ExecuteNonQuery(sql, sErr, conn, trans) >= 0
            If bResult Then
                Dim sInsert As String = "INSERT INTO client_settings (name,startup_page,activity_columns,enabled_pages,layout_locked,enabled_reports,created_at,updated_at) SELECT name,startup_page,activity_columns,enabled_pages,layout_locked,enabled_reports,NOW(),NOW() FROM roles where deleted_at IS NULL"
                bResult = ExecuteNonQuery(sInsert, sErr, conn, trans) >= 0
            End If
            If bResult Then
                bResult = CreateTableIfNecessary("roles", sErr, conn, trans)
            End If
            If bResult Then
                ' If two live roles share a name, the subquery returns two rows, which SQL Server
                ' rejects and SQLite resolves by taking one.
                sql = "UPDATE roles set client_settings_id=(select id from client_settings where client_settings.name=roles.name) where roles.deleted_at is null"
                bResult = ExecuteNonQuery(sql, sErr, conn, trans) >= 0
            End If
        Catch ex As Exception
            bResult = False
            sErr = GetExceptionText(ex)
        Finally
            ' Commits only when every gated step succeeded; any failure or exception rolls back
            ' the copy and the link together.
            If trans IsNot Nothing Then
                If bResult Then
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
                If conn.State = ConnectionState.Open Then conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Makes sure the readers table exists, then sets daylight_savings to 1 on every reader row.
    ''' Both calls use overloads without the caller's connection or transaction, and the result is
    ''' False if either step fails.
    ''' </summary>
    Private Function RunMigration220(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 220")
        Dim bResults As Boolean = False
        bResults = CreateTableIfNecessary("readers", sErr)
        If bResults Then
            Dim sSQL As String = "UPDATE readers set daylight_savings=1"
            bResults = ExecuteNonQuery(sSQL, sErr) >= 0
        End If
        Return bResults
    End Function
End Module
