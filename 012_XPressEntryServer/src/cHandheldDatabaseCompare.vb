' Checks a handheld SQLite database file against the server database on a background thread and
' reports each finding through shared events. RunCheckDatabase stores the file path in shared
' state and starts RunCheckDatabaseThread. That method makes three passes over one sorted table
' list: live row counts, per-table version stamps, then row-by-row field values. Each finding goes
' out as a CompareEvent tagged GOOD or BAD. The run ends with ComparisonFinished, or with
' ComparisonCancelled once CancelCheckDatabase has set the shared flag, which is read between
' tables and between server rows.
Imports System.Threading
Imports System.Data.Common
Imports XPressReportsBackend
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Utilities
''' <summary>
''' All members are Shared, so one set of comparison state serves the whole process; starting
''' another run resets the cancel flag and thread reference that an earlier run also uses.
''' </summary>
Public Class cHandheldDatabaseCompare
    ''' <summary>
    ''' Severity carried by each CompareEvent; the comparison code here raises only GOOD and BAD.
    ''' </summary>
    Public Enum COMPARE_RESULT
        GOOD
        WARN
        BAD
    End Enum
    ''' <summary>
    ''' The Comparison has been cancelled
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Event ComparisonCancelled()
    ''' <summary>
    ''' The Compare has been finished
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Event ComparisonFinished()
    ''' <summary>
    ''' A Comparison Event
    ''' </summary>
    ''' <param name="sType"></param>
    ''' <param name="sHandheld"></param>
    ''' <param name="sServer"></param>
    ''' <param name="sResult"></param>
    ''' <remarks></remarks>
    Public Shared Event CompareEvent(ByVal sType As String, ByVal sHandheld As String, ByVal sServer As String, ByVal sResult As String, ByVal r As COMPARE_RESULT)

    ''' <summary>
    ''' Hands the path from RunCheckDatabase to the worker thread, which copies it once when it
    ''' starts.
    ''' </summary>
    Private Shared m_sFilename As String = ""
    ''' <summary>
    ''' Set by CancelCheckDatabase and cleared by RunCheckDatabase; the worker polls it before each
    ''' table in every pass and before each server row in the data pass.
    ''' </summary>
    Private Shared m_bCancelCheck As Boolean = False

    ''' <summary>
    ''' Holds only the most recently started worker; nothing in this class joins or reads it.
    ''' </summary>
    Private Shared m_tRunningThread As System.Threading.Thread = Nothing


    ''' <summary>
    ''' Lets code outside the class raise CompareEvent, since a VB event can only be raised from its
    ''' declaring type; handlers run synchronously on the caller's thread, which during a check is
    ''' the worker.
    ''' </summary>
    Shared Sub RaiseCompareEvent(ByVal sType As String, ByVal sHandheld As String, ByVal sServer As String, ByVal sResult As String, ByVal r As COMPARE_RESULT)
        RaiseEvent CompareEvent(sType, sHandheld, sServer, sResult, r)
    End Sub

    ''' <summary>
    ''' Only requests a stop: the worker notices at its next poll, raises ComparisonCancelled and
    ''' returns False, and ComparisonFinished is then not raised.
    ''' </summary>
    Public Shared Sub CancelCheckDatabase()
        m_bCancelCheck = True
    End Sub

    ''' <summary>
    ''' Clears the cancel flag first so an earlier cancel does not stop the new run. Returns at
    ''' once; results arrive only through the shared events.
    ''' </summary>
    Public Shared Sub RunCheckDatabase(ByVal sFilename As String)
        m_bCancelCheck = False
        m_sFilename = sFilename
        m_tRunningThread = New Thread(AddressOf RunCheckDatabaseThread)
        m_tRunningThread.Name = "RunCheckDatabaseThread"
        m_tRunningThread.Start()
    End Sub

    ''' <summary>
    ''' Returns False for a missing file or a cancel and True otherwise, including after the outer
    ''' Catch reported an error; when started by RunCheckDatabase the value is discarded.
    ''' </summary>
    Public Shared Function RunCheckDatabaseThread() As Boolean

        Dim sFilename As String = m_sFilename
        If String.IsNullOrEmpty(sFilename) Then
            RaiseCompareEvent("Error", "", "", "Must specify a file", COMPARE_RESULT.BAD)
            Return False
        End If

        ' A path that is set but does not exist gets the same message as an empty one, and neither
        ' case raises ComparisonFinished.
        If System.IO.File.Exists(sFilename) = False Then
            RaiseCompareEvent("Error", "", "", "Must specify a file", COMPARE_RESULT.BAD)
            Return False
        End If

        ' Union of the server and handheld table keys minus a fixed exclusion set; with no
        ' de-duplication, a name returned by both lookups appears twice and is checked twice in
        ' each pass.
        Dim lstTablesInComparison As List(Of String) = New List(Of String)
        Dim htDBSQLCreationStatements As Hashtable = GenerateXPEHandheldDatabaseTablesSQL()
        Dim htServerSQLCreationStatements As Hashtable = GetCreateUsersBadgesStatements()
        For Each key As String In htServerSQLCreationStatements.Keys
            Select Case key
                Case "activity_log", "activity_queue", "catalog_items", "projects", "items", "bio_engines", "freedom_queue", "versions"
                Case Else
                    lstTablesInComparison.Add(key)
            End Select
        Next
        For Each key As String In htDBSQLCreationStatements.Keys
            Select Case key
                Case "activity_log", "activity_queue", "catalog_items", "projects", "items", "bio_engines", "freedom_queue", "versions"
                Case Else
                    lstTablesInComparison.Add(key)
            End Select
        Next
        ' Sorting fixes the order in which all three passes report tables.
        lstTablesInComparison.Sort()
        Dim sConx As String = ""
        Dim sConxHandheld As String = ""

        ' The handheld file is opened as SQLite through a data-source string built from the path;
        ' the server side uses the shared g_sConn string. Finally closes both, and Using disposes
        ' them even when a cancel returns from inside.
        Using conDB As System.Data.Common.DbConnection = modDatabase.NewDBConnection("Data Source=" & sFilename, modDatabase.DB_TYPES.eSqlite)
            Using conSQLServer As System.Data.Common.DbConnection = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.eSqlite)

                Try
                    conDB.Open()
                    conSQLServer.Open()


                    ' Pass 1: the server count skips soft-deleted rows while the handheld count
                    ' takes every row, so equal numbers mean the handheld holds as many rows as
                    ' the server has live rows.
                    For Each sTble As String In lstTablesInComparison
                        If m_bCancelCheck Then
                            RaiseEvent ComparisonCancelled()
                            Return False
                        End If


                        Dim sSelectCount As String = "SELECT COUNT(id) from " & sTble
                        Dim sSelectCountWhere As String = " WHERE deleted_at IS NULL"
                        ' users_last_zone is counted on the server from user_occupancy instead.
                        If sTble = "users_last_zone" Then
                            sSelectCount = "SELECT COUNT(id) from user_occupancy "
                        End If
                        Dim iServerCount As Integer = modDatabase.ExecuteScalarQuery(sSelectCount & sSelectCountWhere, sConx, conSQLServer, Nothing, "")
                        Dim iHandheldCount As Integer = modDatabase.ExecuteScalarQuery("SELECT COUNT(id) from " & sTble, sConxHandheld, conDB, Nothing, "")
                        ' A negative count is treated as a failed query; the server is checked
                        ' first, so a failure on both sides reports only the server one.
                        If iServerCount < 0 Then
                            RaiseCompareEvent("Count", "", "", "SQL ERROR on Count of " & sTble & " " & sConx, COMPARE_RESULT.BAD)
                        ElseIf iHandheldCount < 0 Then
                            RaiseCompareEvent("Count", "", "", "SQL ERROR on Count of " & sTble & " " & sConxHandheld, COMPARE_RESULT.BAD)
                        ElseIf iServerCount = iHandheldCount Then
                            RaiseCompareEvent("Count", iHandheldCount, iServerCount, sTble, COMPARE_RESULT.GOOD)
                        Else
                            RaiseCompareEvent("Count", iHandheldCount, iServerCount, sTble, COMPARE_RESULT.BAD)
                        End If

                    Next


                    Dim sServerLastUpdate As String = ""
                    Dim sHandheldLastUpdate As String = ""

                    ' Pass 2: compares each table's server last-update stamp with the version the
                    ' handheld stored for it in its versions table. Both values are reset per
                    ' table so the Catch never reports the previous table's stamps.
                    For Each sTble As String In lstTablesInComparison
                        If m_bCancelCheck Then
                            RaiseEvent ComparisonCancelled()
                            Return False
                        End If
                        sHandheldLastUpdate = ""
                        sServerLastUpdate = ""
                        Try

                            Dim sValueField As String = "updated_at"
                            Dim sTableName As String = sTble
                            Dim sCheckSQL As String = " WHERE deleted_at IS NULL"

                            ' For users, unless SyncUsersWithoutBadges is set, the server stamp
                            ' considers only users with at least one badge.
                            If sTble = "users_last_zone" Then
                                sValueField = "updated_at"
                                sTableName = "user_occupancy"
                            ElseIf sTble = "users" Then
                                If g_Settings.SyncUsersWithoutBadges = False Then
                                    sCheckSQL &= " AND ((SELECT badges.id from badges where badges.user_id = users.id LIMIT 1) IS NOT NULL)"
                                End If

                            End If

                            sServerLastUpdate = modXpressEntry.GetLastUpdatedSingle(sTableName, sValueField, conSQLServer, Nothing, sCheckSQL)
                            ' The epoch value is mapped to an empty string so it can match an
                            ' empty handheld version instead of counting as a mismatch.
                            If sServerLastUpdate = "1970-01-01 00:00:00" Then
                                sServerLastUpdate = ""
                            End If
                            ' Looked up under the listed name, so users_last_zone uses its own
                            ' versions entry although its server stamp came from user_occupancy.
                            sHandheldLastUpdate = CStr(modDatabase.GetFieldFromDB("versions", "name='" & sTble & "'", "", "version", "", conDB, Nothing))

                            ' Trimmed, case-insensitive text comparison: " abc " and "ABC" match.
                            If sServerLastUpdate.Trim.ToUpper = sHandheldLastUpdate.Trim.ToUpper Then
                                RaiseCompareEvent("Version", sHandheldLastUpdate, sServerLastUpdate, sTble, COMPARE_RESULT.GOOD)
                            Else
                                RaiseCompareEvent("Version", sHandheldLastUpdate, sServerLastUpdate, sTble, COMPARE_RESULT.BAD)
                            End If
                        Catch ex As Exception
                            ' A failure affects only this table; the pass continues with the next.
                            RaiseCompareEvent("Error", sHandheldLastUpdate, sServerLastUpdate, "SQL ERROR on " & sTble & " " & ex.Message, COMPARE_RESULT.BAD)
                        End Try
                    Next

                    ' Pass 3: despite their names, dictServerItemByID holds handheld rows and
                    ' drHandheldItm walks server rows, so each live server row is looked up by id
                    ' in the handheld data. Handheld rows with no server row are not reported
                    ' here; only the count pass reflects them.
                    For Each _Key As String In lstTablesInComparison
                        If m_bCancelCheck Then
                            RaiseEvent ComparisonCancelled()
                            Return False
                        End If

                        Try
                            Dim iDiffCount As Integer = 0
                            Dim sTableName As String = _Key
                            Dim sSelect As String = "*"
                            Dim sSelectWhere As String = " WHERE deleted_at IS NULL"
                            If _Key = "users_last_zone" Then
                                sTableName = "user_occupancy"
                                sSelect = "id, current_zone_id as zone_id, current_zone_timestamp, last_seen_reader_id, last_seen_timestamp "
                            ElseIf _Key = "users" Then
                                If g_Settings.SyncUsersWithoutBadges = False Then
                                    sSelectWhere &= " AND ((SELECT badges.id from badges where badges.user_id = users.id LIMIT 1) IS NOT NULL)"
                                End If
                            End If

                            ' Both field lists are read under the listed name; only fields present
                            ' in both are compared.
                            Dim lstFieldsInHandheld As List(Of String) = modDatabase.GetTableFieldsList(_Key, conDB, Nothing)
                            Dim lstFieldsInComparison As List(Of String) = modDatabase.GetTableFieldsList(_Key, conSQLServer, Nothing)
                            Dim lstTableFieldsInComparison As List(Of String) = New List(Of String)
                            Dim dictServerItemByID As New Hashtable
                            Using dtHandheld As DataTable = modDatabase.GetDataTableBySQL("SELECT * FROM " & _Key, conDB, Nothing, "")
                                For Each drItm As DataRow In dtHandheld.Rows
                                    ' Keys are Long ids, with a null id becoming -1; a duplicate
                                    ' id makes Add throw, and the whole table is then reported by
                                    ' the per-table Catch.
                                    dictServerItemByID.Add(modDatabase.NullToLong(drItm.Item("id"), -1), drItm)
                                Next
                            End Using


                            Dim iServerRowCount As Integer = 0
                            ' The filter drops soft-deleted server rows and, for users, badgeless
                            ' users as in pass 2; for users_last_zone the select aliases
                            ' current_zone_id as zone_id to line up with the handheld column.
                            For Each drHandheldItm As DataRow In modDatabase.GetDataRowsBySQL("SELECT " & sSelect & " FROM " & sTableName & sSelectWhere, conSQLServer, Nothing, "", -1)
                                If m_bCancelCheck Then
                                    RaiseEvent ComparisonCancelled()
                                    Return False
                                End If
                                Dim iHandheldID As Long = modDatabase.NullToLong(drHandheldItm.Item("id"), -1)
                                Dim drServerData As DataRow = Nothing
                                ' Ids of zero or less, including a null read as -1, are never
                                ' looked up and so count as missing; Hashtable returns Nothing for
                                ' an absent key instead of throwing.
                                If iHandheldID > 0 Then
                                    drServerData = dictServerItemByID.Item(iHandheldID)
                                End If
                                If drServerData Is Nothing Then
                                    iDiffCount += 1
                                    ' & binds looser than -, so this shows the difference: with
                                    ' iServerRowCount 7 and iDiffCount 2 it reads "Good:5".
                                    RaiseCompareEvent("Data", "Good:" & iServerRowCount - iDiffCount, "Errors:" & iDiffCount, _Key & " HH Row not found for id: " & iHandheldID, COMPARE_RESULT.BAD)
                                Else
                                    Dim bOneOfFieldsFail As Boolean = False
                                    Dim sFieldsFailed As String = ""
                                    For Each fld As String In lstFieldsInHandheld
                                        If lstFieldsInComparison.Contains(fld) Then
                                            Dim sServerObject As String = modGeneral.NullToString(drServerData(fld), "")
                                            Dim sHandheldObject As String = modGeneral.NullToString(drHandheldItm(fld), "")
                                            ' Double quotes are stripped from the server value and
                                            ' semicolons in the handheld value become commas, so
                                            ' handheld a;b equals server "a,b" in quotes; any
                                            ' other difference, including case or spacing, is a
                                            ' mismatch.
                                            sHandheldObject = sHandheldObject.Replace(Chr(34), "")
                                            If sServerObject.Replace(";", ",") <> sHandheldObject Then
                                                bOneOfFieldsFail = True
                                                sFieldsFailed &= fld & ","
                                            End If
                                        End If
                                    Next

                                    If bOneOfFieldsFail Then
                                        sFieldsFailed = sFieldsFailed.TrimEnd(","c)
                                        iDiffCount += 1
                                        ' Both rows go out as JSON, the handheld row in the
                                        ' sHandheld slot and the server row in the sServer slot,
                                        ' with the failing field names in the result text.
                                        Dim sServerJSON As String = modJSON.ConvertDataRowToJSONString(BuildHeaderString(drServerData.Table), drServerData, Nothing)
                                        Dim sHHJSON As String = modJSON.ConvertDataRowToJSONString(BuildHeaderString(drHandheldItm.Table), drHandheldItm, Nothing)
                                        RaiseCompareEvent("Data", sServerJSON, sHHJSON, _Key & " Data Not Matching in Fields:" & sFieldsFailed, COMPARE_RESULT.BAD)
                                    End If
                                End If
                                ' Stops reading this table at the 21st differing row; the summary
                                ' below still runs with the partial counts.
                                If iDiffCount > 20 Then Exit For
                                ' Checked before the increment, so it fires after the 1001st,
                                ' 2001st row and so on, reporting 1000, 2000 rows.
                                If (iServerRowCount Mod 1000 = 0) And (iServerRowCount > 0) Then
                                    RaiseCompareEvent("Data", "Good:" & iServerRowCount - iDiffCount, "Errors:" & iDiffCount, _Key, COMPARE_RESULT.GOOD)
                                End If
                                iServerRowCount += 1
                            Next
                            ' GOOD only when no row was missing or different; Good is rows read
                            ' minus differing rows.
                            If iDiffCount = 0 Then
                                RaiseCompareEvent("Data", "Good:" & iServerRowCount - iDiffCount, "Errors:" & iDiffCount, _Key, COMPARE_RESULT.GOOD)
                            Else
                                RaiseCompareEvent("Data", "Good:" & iServerRowCount - iDiffCount, "Errors:" & iDiffCount, _Key, COMPARE_RESULT.BAD)
                            End If
                        Catch ex As Exception
                            ' Any failure here, such as a duplicate handheld id or a compared
                            ' field absent from the server row, ends only this table.
                            RaiseCompareEvent("Data", "", "", "Error with table : " & _Key & " " & modGeneral.GetExceptionText(ex, 25), COMPARE_RESULT.BAD)
                        End Try
                    Next
                Catch ex As Exception
                    ' Reached for failures outside the per-table handlers, such as either
                    ' connection failing to open; the run still ends with ComparisonFinished and
                    ' True.
                    RaiseCompareEvent("Error", "", "", "Error in Comparison: " & modGeneral.GetExceptionText(ex, 25), COMPARE_RESULT.BAD)
                Finally
                    If conSQLServer.State = ConnectionState.Open Then conSQLServer.Close()
                    If conDB.State = ConnectionState.Open Then conDB.Close()
                End Try


            End Using
        End Using

        ' Reached after normal completion or an outer error, never after a cancel or a failed file
        ' check.
        RaiseEvent ComparisonFinished()
        Return True
    End Function
End Class

''' <summary>
''' A Key Value DummyItem class that accepts an item in the constructor
''' </summary>
''' <remarks></remarks>

Public Class ItemWithIDAndBaseData
    Inherits Ralvaria.Forms.ItemWithID
    ''' <summary>
    ''' The base data item
    ''' </summary>
    ''' <remarks></remarks>
    Public data As Ralvaria.Models.BaseData = Nothing
    ''' <summary>
    ''' Value and id go to the base constructor; bd is stored in the public data field as given.
    ''' </summary>
    Public Sub New(ByVal sValue As String, ByVal sID As String, ByVal bd As Ralvaria.Models.BaseData)
        MyBase.New(sValue, sID)
        data = bd
    End Sub
    ''' <summary>
    ''' Defers to the base, so the displayed text comes from ItemWithID and data plays no part in
    ''' it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return MyBase.ToString()
    End Function
End Class
