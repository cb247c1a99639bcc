' Migrations 227 through 282 for the XPressEntry database, each a private function that takes a
' connection, a transaction and a ByRef error string, and returns True on success. Most of them
' ignore the connection and transaction passed in. They open a fresh connection from g_sConn, do
' their work in a transaction of their own, and commit or roll back in Finally; 260 and 270
' instead run directly on the caller's connection and transaction. The data work moves legacy
' values into newer tables: numbered custom user fields go to udfs and users_udfs, old data
' manager settings go to datamanager_table_states, and mustering_groups goes to muster_sites and
' its zone link tables. Migration 278 reads mustering_groups, which 280 later drops, so they must
' run in ascending order, and 282 adds two SQL Server helper functions when they are absent.
Option Strict Off
Option Explicit On


Imports System.Data.Common
Imports System.Data.SQLite
Imports DataManagerBase
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Ralvaria.Certificates
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Encryption
Imports Ralvaria.Models
Imports Ralvaria.RFID
Imports Ralvaria.Utilities
Imports XPressEntryDatabaseTool.Models
Imports XpressEntry.TextFiles
Imports XPressEntryDatabaseTool.Safepass

Partial Module modDatabaseXPE
    ''' <summary>
    ''' Moves the ten NCUDF settings into udfs rows and each user's non-empty user_field_data_N
    ''' columns into users_udfs rows, in one transaction on a connection opened here. Because conn
    ''' and trans are ByVal, replacing them leaves the caller's objects as they were. Any failure
    ''' throws inside Try, puts the message in sErr and rolls everything back, so none of a partial
    ''' copy is committed.
    ''' </summary>
    Private Function RunMigration227(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bsuccess As Boolean = False
        UpdateSplashStatus(modDatabaseTool.GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 227") 'Changing custom fields to UDFs
        Try
            trans = Nothing
            conn = NewDBConnection(g_sConn)
            conn.Open()
            trans = conn.BeginTransaction
            bsuccess = CreateTableIfNecessary("udfs", sErr, conn, trans)
            If Not bsuccess Then
                Throw New Exception("Failed to create udfs: " & sErr)
            End If

            ' Order matters: a setting's position in this list plus one is its UDF number. That
            ' number is used for display_index, for the data manager name lookup and to match the
            ' user_field_data_N column it replaces.
            Dim udfList As New List(Of UDFWithType)
            udfList.Add(g_Settings.NCUDF1)
            udfList.Add(g_Settings.NCUDF2)
            udfList.Add(g_Settings.NCUDF3)
            udfList.Add(g_Settings.NCUDF4)
            udfList.Add(g_Settings.NCUDF5)
            udfList.Add(g_Settings.NCUDF6)
            udfList.Add(g_Settings.NCUDF7)
            udfList.Add(g_Settings.NCUDF8)
            udfList.Add(g_Settings.NCUDF9)
            udfList.Add(g_Settings.NCUDF10)

            'Get the UDF list first, setup UDFs table
            Dim fieldNames As New List(Of String)
            ' fieldData must hold values in exactly the order of fieldNames, since InsertRecord
            ' receives the two lists side by side.
            Dim fieldData As New List(Of Object)
            fieldNames.Add("external_id")
            fieldNames.Add("name")
            fieldNames.Add("display_index")
            fieldNames.Add("udf_type")
            fieldNames.Add("show_globally")
            fieldNames.Add("lookup_table")
            fieldNames.Add("lookup_field")
            fieldNames.Add("lookup_value")
            fieldNames.Add("created_at")
            fieldNames.Add("updated_at")

            ' dmUDF maps a UDF number to the external field name held in the old data manager
            ' setting. For example, a customFields entry with key Department and value
            ' user_field_data_3 stores dmUDF(3) = Department. Values without the prefix are
            ' skipped, and a remainder that CInt cannot parse throws and rolls back the migration.
            Dim dmUDF As New Hashtable
            Dim ht As Hashtable = GetOldDataManagerSetting(conn, trans)
            If ht IsNot Nothing Then
                If ht.ContainsKey("customFields") Then
                    For Each entry As DictionaryEntry In CType(ht("customFields"), Hashtable)
                        If entry.Value.ToString.Contains("user_field_data_") Then
                            dmUDF(CInt(entry.Value.ToString.Replace("user_field_data_", ""))) = entry.Key
                        End If
                    Next
                End If
            End If

            Dim i As Integer = 1
            For idx As Integer = 0 To udfList.Count - 1 'Standard for loop starts at 0
                Dim udf As UDFWithType = udfList.Item(idx)
                ' The type is reloaded on every pass. When it is above zero, the external name
                ' comes from dmUDF, and GetExternalNameFromUDF is used only for numbers missing
                ' there.
                Dim dmType As DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE = LoadDMTypeFromSetting(conn, trans)
                Dim dmudfName As String = ""
                If dmType > 0 Then
                    Dim index As Integer = idx + 1
                    If dmUDF.ContainsKey(index) Then
                        dmudfName = CStr(dmUDF(index))
                    Else
                        dmudfName = GetExternalNameFromUDF(dmType, idx + 1)
                    End If
                End If
                ' With no data manager name, external_id is written as Nothing rather than as an
                ' empty string.
                If Not String.IsNullOrEmpty(dmudfName) Then
                    fieldData.Add(dmudfName)
                Else
                    fieldData.Add(Nothing)
                End If
                fieldData.Add(udf.sName)
                ' i runs from 1 to 10 in step with idx, so the Nth setting gets display_index N.
                fieldData.Add(i)
                fieldData.Add(udf.iType)
                fieldData.Add(udf.bShowGlobally)
                fieldData.Add(udf.sLookupTable)
                fieldData.Add(udf.sLookupField)
                fieldData.Add(udf.sLookupValue)
                fieldData.Add(UtcNowForDBInsert)
                fieldData.Add(UtcNowForDBInsert)

                Dim plugin_id As Integer = -1
                bsuccess = InsertRecord(fieldNames, fieldData, "udfs", g_sConn, 0, conn, trans, sErr, False, plugin_id)
                If Not bsuccess Then
                    Throw New Exception("Failed to insert UDF from Settings: " & sErr)
                End If
                ' Cleared after each insert so that the next UDF's values start again at the first
                ' column.
                fieldData.Clear()

                i = i + 1
            Next

            bsuccess = CreateTableIfNecessary("users_udfs", sErr, conn, trans)
            If Not bsuccess Then
                Throw New Exception("Failed to create users_udfs: " & sErr)
            End If

            Dim dt As DataTable
            ' Only users that are not soft-deleted are copied. The ten columns are named one by
            ' one because the loop below takes the UDF number from each column name's suffix.
            dt = GetDataTableBySQL("SELECT id, external_id, user_field_data_1, user_field_data_2, user_field_data_3, user_field_data_4, user_field_data_5,user_field_data_6, user_field_data_7, user_field_data_8, user_field_data_9, user_field_data_10 FROM users WHERE deleted_at IS NULL", conn, trans, sErr)

            If dt Is Nothing Then
                Throw New Exception("Failed to get user_field_data from users: " & sErr)
            Else
                fieldNames.Clear()
                fieldNames.Add("external_id")
                fieldNames.Add("user_id")
                fieldNames.Add("udf_id")
                fieldNames.Add("value")
                fieldNames.Add("created_at")
                fieldNames.Add("updated_at")

                For Each row As DataRow In dt.Rows
                    fieldData.Clear()

                    Dim userID As Integer = NullToInteger(row("id"))
                    For Each col As DataColumn In dt.Columns
                        ' id and external_id identify the user and are not field data, so they
                        ' produce no users_udfs row.
                        If col.ColumnName = "id" OrElse col.ColumnName = "external_id" Then
                            Continue For
                        End If
                        Dim value As String = NullToString(row(col), "")
                        If Not String.IsNullOrEmpty(value) Then
                            fieldData.Clear()
                            ' For example, user id 42 with user_field_data_3 = Sales yields
                            ' external_id 42_3, user_id 42, udf_id 3 and value Sales. Empty or
                            ' null columns give no row, so a user with no custom data gets none.
                            Dim udfindex As String = col.ColumnName.Replace("user_field_data_", "")
                            Dim primaryKey As String = ""
                            Dim user_id As String = NullToString(row("id"), "")
                            If Not String.IsNullOrEmpty(user_id) AndAlso Not String.IsNullOrEmpty(udfindex) Then
                                primaryKey = user_id & "_" & udfindex
                            End If
                            ' primaryKey stays empty only when the id or the suffix is empty, and
                            ' external_id is then stored as Nothing.
                            If Not String.IsNullOrEmpty(primaryKey) Then
                                fieldData.Add(primaryKey)
                            Else
                                fieldData.Add(Nothing)
                            End If
                            fieldData.Add(userID)
                            fieldData.Add(udfindex)
                            fieldData.Add(value)
                            fieldData.Add(UtcNowForDBInsert)
                            fieldData.Add(UtcNowForDBInsert)

                            Dim plugin_id As Integer = -1
                            bsuccess = InsertRecord(fieldNames, fieldData, "users_udfs", g_sConn, 0, conn, trans, sErr, False, plugin_id)
                            If Not bsuccess Then
                                Throw New Exception("Failed to insert user_udfs: " & sErr)
                            End If
                        End If
                    Next
                Next
            End If

            bsuccess = True
        Catch ex As Exception
            bsuccess = False
            sErr = ex.Message
        Finally
            ' bsuccess is True only after every step above has finished without throwing, so this
            ' commits all of the inserts or none of them.
            If trans IsNot Nothing Then
                If bsuccess Then
                    trans.Commit()
                Else
                    trans.Rollback()
                End If
            End If

            If trans IsNot Nothing Then
                trans.Dispose()
                trans = Nothing
            End If

            ' This connection was opened by the method itself, so it is closed and disposed here;
            ' the caller's connection is left open.
            If conn IsNot Nothing Then
                If conn.State = ConnectionState.Open Then conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try
        Return bsuccess
    End Function

    ''' <summary>
    ''' Makes sure reader_profiles has the expected schema, then sets ocr_read_single_line to 1 on
    ''' every row, using a connection and transaction of its own.
    ''' </summary>
    Private Function RunMigration230(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bsuccess As Boolean = False
        Try
            conn = NewDBConnection(g_sConn)
            conn.Open()
            trans = conn.BeginTransaction
            bsuccess = CreateTableIfNecessary("reader_profiles", sErr, conn, trans)
            If bsuccess Then
                Dim sSQL As String = "UPDATE reader_profiles SET ocr_read_single_line=1 "
                ' The update's result is not checked, so bsuccess becomes True as long as nothing
                ' throws. A failed table step throws instead, so Finally rolls back.
                ExecuteNonQuery(sSQL, sErr, conn, trans)
            Else
                Throw New Exception("Failed to create reader_profiles: " & sErr)
            End If
            bsuccess = True
        Catch ex As Exception
            bsuccess = False
            sErr = ex.Message
        Finally
            If trans IsNot Nothing Then
                If bsuccess Then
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
        Return bsuccess
    End Function

    ''' <summary>
    ''' Copies each reader profile's enable_secondary_validation value into
    ''' enable_form_field_on_entry. The rows are read before CreateTableIfNecessary runs, so dt
    ''' shows the table as it stood beforehand.
    ''' </summary>
    Private Function RunMigration243(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = False
        Try
            conn = NewDBConnection(g_sConn)
            conn.Open()
            trans = conn.BeginTransaction

            Dim dt As DataTable = GetDataTableBySQL("SELECT * FROM reader_profiles", conn, trans, sErr)
            If dt Is Nothing Then
                ' Returning here still runs Finally, which rolls back because bSuccess is still
                ' False.
                Return False
            End If

            bSuccess = CreateTableIfNecessary("reader_profiles", sErr, conn, trans)
            If bSuccess Then
                ' If the old column is absent there is nothing to copy, and the result is that of
                ' the table step alone.
                If dt IsNot Nothing AndAlso dt.Columns.Contains("enable_secondary_validation") Then
                    For Each row As DataRow In dt.Rows
                        Dim parameters As New List(Of DbParameter)
                        parameters.Add(NewDbParameter("enable_form_field_on_entry", DbType.Boolean, row("enable_secondary_validation")))
                        parameters.Add(NewDbParameter("id", DbType.Int32, row("id")))
                        Dim sSQL As String = "UPDATE reader_profiles SET updated_at=NOW(), enable_form_field_on_entry = @enable_form_field_on_entry WHERE id = @id"
                        Dim result As Integer = ExecuteNonQuery(sSQL, parameters, sErr, conn, trans)
                        ' A failed row update marks the migration as failed, but the loop carries
                        ' on; the rollback in Finally then undoes the updates to every row.
                        If result = -1 Then
                            bSuccess = False
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            bSuccess = False
            sErr = ex.Message
        Finally

            If trans IsNot Nothing Then
                If bSuccess Then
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
        Return bSuccess
    End Function

    ''' <summary>
    ''' Replaces a text_size of -1 with 1 in reader_profiles on the caller's connection and
    ''' transaction, leaving the commit to the caller. It returns True whatever the update does, and
    ''' any error text from ExecuteNonQuery is left in sErr.
    ''' </summary>
    Private Function RunMigration260(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = True

        Dim sSQL As String = "UPDATE reader_profiles SET text_size=1 WHERE text_size=-1"
        ExecuteNonQuery(sSQL, sErr, conn, trans)
        Return bSuccess

    End Function

    ''' <summary>
    ''' Copies the old data manager settings into datamanager_table_states, one status per key, each
    ''' saved with Guid.Empty, on the caller's connection and transaction. Nothing is written when
    ''' the setting is missing or has no keys. The results of CreateTableIfNecessary and of each
    ''' save are not checked, and the function returns True.
    ''' </summary>
    Private Function RunMigration270(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim sDateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
        Dim bSuccess As Boolean = True

        Dim htDM As Hashtable = GetOldDataManagerSetting(conn, trans)
        If htDM IsNot Nothing AndAlso htDM.Keys.Count > 0 Then
            CreateTableIfNecessary("datamanager_table_states", sErr, conn, trans)
            ' These keys hold times and are written through Format with sDateFormat, so a date
            ' value comes out with a 24-hour time and three-digit milliseconds, such as
            ' 14:05:09.500. Keys absent from the setting are skipped.
            Dim aTimestamps() As String = New String() {"last_timestamp", "last_push_users", "last_push_badges", "last_set_inactive", "last_deleted_badge", "last_activity", "last_sync", "last_partial_sync", "last_user_updated", "user_modified_at", "last_changed_sync"}
            For Each sKey As String In aTimestamps
                If htDM.ContainsKey(sKey) Then
                    SaveDataManagerTableStatus(sKey, Format(htDM(sKey), sDateFormat), Guid.Empty, conn, trans, sErr)
                End If
            Next

            ' last_event and last_activity are listed more than once, and last_activity also
            ' appears in aTimestamps. Keys that also appear in aTimestamps are skipped here, so
            ' their formatted value is kept.
            Dim aOthers() As String = New String() {"last_event", "journal_database_number", "journal_database_port_1", "journal_database_port_2", "last_event_id", "server", "domain", "redundant_server", "redundant_domain", "active_session_keys_array", "last_external", "dm_last_activity",
                                             "last_event", "last_activity", "last_activity", "last_log_id"}

            For Each sKey As String In aOthers
                If htDM.ContainsKey(sKey) AndAlso Array.IndexOf(aTimestamps, sKey) < 0 Then
                    ' These values are stored as their plain string form, with no date formatting.
                    SaveDataManagerTableStatus(sKey, CStr(htDM(sKey)), Guid.Empty, conn, trans, sErr)
                End If
            Next
        End If

        Return bSuccess
    End Function

    ''' <summary>
    ''' Builds two link tables from mustering_groups. muster_sites_monitored_zones gets one row per
    ''' zone in each group's zone_list, and muster_sites_muster_to_zones gets one row per group
    ''' holding its zone_end_id. muster_site_id is the mustering_groups id, which 280 keeps when it
    ''' copies the groups into muster_sites. Soft-deleted groups are left out, and any insert
    ''' failure throws and rolls back both tables.
    ''' </summary>
    Private Function RunMigration278(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = False
        Try
            conn = NewDBConnection(g_sConn)
            conn.Open()
            trans = conn.BeginTransaction

            'Create new table
            bSuccess = CreateTableIfNecessary("muster_sites_monitored_zones", sErr, conn, trans)

            If Not bSuccess Then
                Throw New Exception("Failed to create table muster_sites_monitored_zones")
            End If

            'Populate muster_sites_monitored_zones from mustering_groups
            Dim dt As DataTable = GetDataTableBySQL("SELECT id, zone_list FROM mustering_groups WHERE deleted_at IS NULL", conn, trans, sErr)
            ' A null result or an empty table just skips filling the table; the migration can
            ' still succeed.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    ' For example, "(1,2,3)" becomes "1", "2" and "3", giving one row each. Spaces
                    ' are trimmed, so "(1, 2)" yields "2". Empty entries, as from an empty or null
                    ' zone_list, are skipped.
                    Dim zones() As String = NullToString(row("zone_list"), "").Trim("("c).Trim(")"c).Split(","c)
                    For Each zone As String In zones
                        If String.IsNullOrWhiteSpace(zone) Then Continue For
                        Dim fieldnames As New List(Of String)
                        Dim fieldData As New List(Of Object)
                        fieldnames.Add("muster_site_id")
                        fieldData.Add(NullToInteger(row("id")))
                        fieldnames.Add("zone_id")
                        ' zone_id is stored as the trimmed text of the entry, with no conversion
                        ' to a number.
                        fieldData.Add(zone.Trim())
                        fieldnames.Add("created_at")
                        fieldData.Add(UtcNowForDBInsert)
                        fieldnames.Add("updated_at")
                        fieldData.Add(UtcNowForDBInsert)
                        Dim Insert_plugin_id As Integer = -1
                        If Not InsertRecord(fieldnames, fieldData, "muster_sites_monitored_zones", g_sConn, 0, conn, trans, sErr, False, Insert_plugin_id) Then
                            Throw New Exception("Failed to insert muster_sites_monitored_zones: " & sErr)
                        End If
                    Next
                Next
            End If

            'Create new table
            bSuccess = CreateTableIfNecessary("muster_sites_muster_to_zones", sErr, conn, trans)

            If Not bSuccess Then
                Throw New Exception("Failed to create table muster_sites_muster_to_zones")
            End If
            'Populate muster_sites_muster_to_zones from mustering_groups
            dt = GetDataTableBySQL("SELECT id, zone_end_id FROM mustering_groups WHERE deleted_at IS NULL", conn, trans, sErr)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    Dim fieldnames As New List(Of String)
                    Dim fieldData As New List(Of Object)
                    fieldnames.Add("muster_site_id")
                    fieldData.Add(NullToInteger(row("id")))
                    fieldnames.Add("zone_id")
                    ' Unlike the zone list above, zone_end_id goes through NullToInteger, and
                    ' every selected group gets exactly one row.
                    fieldData.Add(NullToInteger(row("zone_end_id")))
                    fieldnames.Add("created_at")
                    fieldData.Add(UtcNowForDBInsert)
                    fieldnames.Add("updated_at")
                    fieldData.Add(UtcNowForDBInsert)
                    Dim Insert_plugin_id As Integer = -1
                    If Not InsertRecord(fieldnames, fieldData, "muster_sites_muster_to_zones", g_sConn, 0, conn, trans, sErr, False, Insert_plugin_id) Then
                        Throw New Exception("Failed to insert muster_sites_muster_to_zones: " & sErr)
                    End If
                Next
            End If

            bSuccess = True
        Catch ex As Exception
            bSuccess = False
            sErr = ex.Message
        Finally
            If trans IsNot Nothing Then
                If bSuccess Then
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

        Return bSuccess
    End Function

    ''' <summary>
    ''' Copies every mustering_groups row into muster_sites, including soft-deleted rows with their
    ''' deleted_at kept, then drops mustering_groups. Because 278 reads mustering_groups, it has to
    ''' run before this one.
    ''' </summary>
    Private Function RunMigration280(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = False
        Try
            conn = modDatabase.NewDBConnection(modDatabase.g_sConn)
            conn.Open()
            trans = conn.BeginTransaction

            'Create new table
            bSuccess = CreateTableIfNecessary("muster_sites", sErr, conn, trans)

            If bSuccess Then
                'make sure to keep the old primary keys
                Dim sSQL As String = "SET IDENTITY_INSERT muster_sites ON"
                ' Writing explicit values into the identity id column keeps the muster_site_id
                ' values already stored by 278 pointing at the right sites.
                ExecuteNonQuery(sSQL, sErr, conn, trans)
                sSQL = "INSERT INTO muster_sites(id, external_id, external_data, name, admin_emails, updated_at, deleted_at, created_at) 
                              SELECT id, external_id, external_data, name, admin_emails, updated_at, deleted_at, created_at FROM mustering_groups"

                ' Only the copy is checked. A return of -1 counts as a failure and rolls back, so
                ' the old table stays. The results of the IDENTITY_INSERT and DROP statements are
                ' not checked.
                bSuccess = ExecuteNonQuery(sSQL, sErr, conn, trans) > -1
                If bSuccess Then

                    'need to turn identity insert off after adding records
                    sSQL = "SET IDENTITY_INSERT muster_sites OFF"
                    ExecuteNonQuery(sSQL, sErr, conn, trans)

                    'now delete the old table
                    sSQL = "DROP TABLE mustering_groups"
                    ' The drop runs inside the same transaction, so a rollback in Finally would
                    ' undo it as well.
                    ExecuteNonQuery(sSQL, sErr, conn, trans)

                    bSuccess = True
                End If
            End If

        Catch ex As Exception
            bSuccess = False
            sErr = ex.Message
        Finally
            If trans IsNot Nothing Then
                If bSuccess Then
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

        Return bSuccess
    End Function

    ''' <summary>
    ''' Creates the SQL Server functions dbo.udf_parseUrl and dbo.udf_SplitVariable if they are
    ''' absent, each through its own ExecuteNonQuery call, on a connection and transaction of its
    ''' own. bSuccess starts as True, so when both functions already exist an empty transaction is
    ''' committed and True is returned.
    ''' </summary>
    Private Function RunMigration282(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = True
        Try
            conn = modDatabase.NewDBConnection(modDatabase.g_sConn)
            conn.Open()
            trans = conn.BeginTransaction

            ' Name: dbo.udf_parseUrl
            ' Desc: This is a function to return a value from a URL like StackOverflow.com/Browse?sort=newest
            ' sort would be called @Param, then this would return newest

            'Create dbo.udf_parseUrl
            'Check for Duplication Errors
            Dim bUdfParseUrl As Boolean = False
            ' These flags mean "create it". Each is True only when its sysobjects lookup succeeded
            ' and returned no row, so a failed lookup leaves the flag False and creation is
            ' skipped.
            Dim bUdfSplit As Boolean = False
            Dim dt As DataTable = GetDataTableBySQL("SELECT * 
            FROM   sysobjects 
            WHERE  id = object_id(N'[udf_parseUrl]')", conn, trans, sErr)

            'If table is empty, then function object does not exist
            If dt IsNot Nothing AndAlso dt.Rows.Count = 0 Then
                bUdfParseUrl = True
            End If

            Dim dt2 As DataTable = GetDataTableBySQL("SELECT * 
            FROM   sysobjects 
            WHERE  id = object_id(N'[udf_SplitVariable]')", conn, trans, sErr)

            'If table is empty, then function object does not exist
            If dt2 IsNot Nothing AndAlso dt2.Rows.Count = 0 Then
                bUdfSplit = True
            End If

            If bUdfParseUrl Then
                ' For example, with Data '&a=1&b=22' and Param 'b', PatIndex finds '&b=' at 6 in '&'+Data, so
                ' the value starts at 8. There is no '&' after it, so the length is LEN('&22')-1 =
                ' 2 and the function returns '22'. When the parameter is not found it returns
                ' NULL.
                Dim sql As String = "
--Function to serve the same purpose as ParseURL in code
--Use it like this
--DECLARE @TEST VARCHAR(3000) = '&request=ACCESS&user_id=121&door_id=2&reader_id=22&timestamp=2021-04-09 21:55:21+0000&enter_exit=0&badge_no=9999&message_content=Missing Item on Exit&missing_items=7&raw_badge_data=9999&searched=false&host_name=';
--PRINT dbo.udf_parseUrl(@TEST, 'missing_items');
CREATE FUNCTION dbo.udf_parseUrl(@Data nvarchar(3072), @Param nvarchar(50))
RETURNS nvarchar(3072)
AS
BEGIN 
DECLARE @PatIndex int = PatIndex('%[&?]'+@param+'=%', '&'+@Data)
if @PatIndex <= 0
	return NULL
DECLARE @ParamIndex int = (select @PatIndex+LEN(@param)+1)
if @ParamIndex = -1
	return NULL

-- @ParamValueSubstring chops off everthing before the first instance of the parameter value
DECLARE @ParamValueSubstring varchar(8000) = SubString(@Data, @ParamIndex, 8000)

DECLARE @AmpIndex int = (SELECT CHARINDEX('&', @ParamValueSubstring))-1
DECLARE @RemainingLength int = (SELECT LEN('&'+ @ParamValueSubstring))-1
DECLARE @valueLength int = -1
DECLARE @returnValue varchar(3072)
-- find first instance of ' ' or & after parameter value
IF @AmpIndex = -1
  SET @valueLength = @RemainingLength
ELSE  
  SET @valueLength = @AmpIndex 

IF(@valueLength = -1) -- check to see if there was '&' following the parameter value
BEGIN
   SET @valueLength = 8000
END

SET @returnValue = Left(@ParamValueSubstring, @valueLength) 
return @returnValue
END
"
                If modDatabase.ExecuteNonQuery(sql, sErr, conn, trans) = -1 Then
                    bSuccess = False
                End If
            End If
            ' The second function is tried only if the first step did not fail, and a failure of
            ' either rolls back both.
            If bSuccess Then
                If bUdfSplit Then
                    ' udf_SplitVariable returns one row per piece, with Id counting from 1. For
                    ' example, '1;2;3' gives rows (1,'1'), (2,'2') and (3,'3'), and 'a;' gives 'a'
                    ' and an empty Value. Quotes are stripped first and each piece is trimmed.
                    ' 'emptynull' or an empty list gives a single row with an empty Value.
                    Dim sql As String = "
--This is a function to return a table from a string using the split values.
--it's black magic from here: https://stackoverflow.com/questions/2944511/sql-server-in-clause-with-a-declared-variable
CREATE FUNCTION dbo.udf_SplitVariable
(
    @List varchar(8000),
    @SplitOn varchar(5) = ';'
)

RETURNS @RtnValue TABLE
(
    Id INT IDENTITY(1,1),
    Value VARCHAR(8000)
)

AS
BEGIN

--Account for ticks
SET @List = (REPLACE(@List, '''', ''))

--Account for 'emptynull'
IF LTRIM(RTRIM(@List)) = 'emptynull'
BEGIN
    SET @List = ''
END

--Loop through all of the items in the string and add records for each item
WHILE (CHARINDEX(@SplitOn,@List)>0)
BEGIN

    INSERT INTO @RtnValue (value)
    SELECT Value = LTRIM(RTRIM(SUBSTRING(@List, 1, CHARINDEX(@SplitOn, @List)-1)))  

    SET @List = SUBSTRING(@List, CHARINDEX(@SplitOn,@List) + LEN(@SplitOn), LEN(@List))

END

INSERT INTO @RtnValue (Value)
SELECT Value = LTRIM(RTRIM(@List))

RETURN

END "
                    If modDatabase.ExecuteNonQuery(sql, sErr, conn, trans) = -1 Then
                        bSuccess = False
                    End If
                End If
            End If


        Catch ex As Exception
            bSuccess = False
            sErr = ex.Message
        Finally
            ' bSuccess reflects both creation steps, and any exception above has already set it to
            ' False, so this commits only when neither step failed.
            If trans IsNot Nothing Then
                If bSuccess Then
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

        Return bSuccess
    End Function

End Module
