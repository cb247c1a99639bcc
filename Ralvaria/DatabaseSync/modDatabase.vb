Imports System.Data
Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging

Namespace Ralvaria.DatabaseSync

    ''' <summary>
    ''' The data layer of the XPressEntry programs: ADO.NET objects for the configured engine
    ''' (g_sConn, g_iConnType), queries, inserts and updates, and the table and index scripts.
    ''' SQLite connections get a NOW() function and SQL Server commands GETUTCDATE() for it, so the
    ''' programs' SQL runs there unchanged.
    ''' </summary>
    Public Module modDatabase

        ''' <summary>Database engines; 1 is SQL Server (modDatabaseXPE compares g_iConnType with 1).</summary>
        Public Enum DB_TYPES
            NOT_SET = 0
            NONE = 0
            NOT_SET_YET = 0
            UNKNOWN = 0
            DB_UNKNOWN = 0
            DB_IGNORE = 0
            Default_DB = 0
            SQLSERVER = 1
            SQL_SERVER = 1
            MSSQL = 1
            DB_SQL_SERVER = 1
            DB_SQLSERVER = 1
            dbtSQLServer = 1
            SQLITE = 2
            SQL_Lite = 2
            SQLite_DB = 2
            SQLITE3 = 2
            DB_SQLITE = 2
            eSqlite = 2
            MYSQL = 3
            MySQL_DB = 3
            ODBC = 4
            OLDLITESPEED = 5
            XPRESSENTRY = 6
        End Enum

        Public Delegate Sub UpdateSplashStatusDelegate(sStatus As String)

        Public g_sConn As String = ""
        Public g_iConnType As DB_TYPES = DB_TYPES.SQLITE
        Public g_sPathData As String = ""
        Public m_writeLogDelegate As WriteLogDelegate = Nothing
        ''' <summary>SQLite's journal_mode, locking_mode and synchronous for every connection (the server's sqlite_*= switches); empty keeps SQLite's own.</summary>
        Public g_sSQLiteDBJournalMode As String = ""
        Public g_sSQLiteDBLockingMode As String = ""
        Public g_sSQLiteDBSynchronousMode As String = ""

        ''' <summary>Table name to the column list of its CREATE TABLE statement, e.g. "(id INTEGER PRIMARY KEY, name TEXT)".</summary>
        Public g_htTableCreateStatements As New Hashtable(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Table name to the version of its CREATE statement.</summary>
        Public g_htTableVersions As New Hashtable(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Indexes that RunCreateIndex makes; filled by DBIndexAddStandard.</summary>
        Public g_lstTablesIndexes As New List(Of DBIndexInfo)

        ''' <summary>The SQL with NOW() written for conn's engine: GETUTCDATE() on SQL Server; SQLite has NOW() registered.</summary>
        Public Function SQL_NOW(sSQL As String, conn As DbConnection) As String
            If ConnTypeOf(conn) <> DB_TYPES.SQLSERVER Then Return sSQL
            Return Regex.Replace(sSQL, "\bNOW\(\)", "GETUTCDATE()", RegexOptions.IgnoreCase)
        End Function

        Private ReadOnly s_oRegisterLock As New Object
        Private s_bFunctionsRegistered As Boolean = False

        ''' <summary>NOW() for SQLite: the current UTC time in the text form that DateTime parameters are stored in.</summary>
        <SQLiteFunction(Name:="NOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
        Private Class SQLiteNowFunction
            Inherits SQLiteFunction
            Public Overrides Function Invoke(args() As Object) As Object
                Return DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF")
            End Function
        End Class

        ''' <summary>GETDATE() of SQL Server for SQLite: the current local time.</summary>
        <SQLiteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
        Private Class SQLiteGetDateFunction
            Inherits SQLiteFunction
            Public Overrides Function Invoke(args() As Object) As Object
                Return DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF")
            End Function
        End Class

        ''' <summary>DATALENGTH() of SQL Server for SQLite: the bytes of a value (text as UTF-8); NULL stays NULL.</summary>
        <SQLiteFunction(Name:="DATALENGTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Private Class SQLiteDataLengthFunction
            Inherits SQLiteFunction
            Public Overrides Function Invoke(args() As Object) As Object
                If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
                If TypeOf args(0) Is Byte() Then Return CType(args(0), Byte()).Length
                Return Text.Encoding.UTF8.GetByteCount(Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture))
            End Function
        End Class

        Private Function ConnTypeOf(conn As DbConnection) As DB_TYPES
            If TypeOf conn Is SQLiteConnection Then Return DB_TYPES.SQLITE
            If TypeOf conn Is SqlConnection Then Return DB_TYPES.SQLSERVER
            Return g_iConnType
        End Function

        Public Function NewDBConnection(sConn As String, Optional iConnType As DB_TYPES = DB_TYPES.NOT_SET) As DbConnection
            If iConnType = DB_TYPES.NOT_SET Then iConnType = g_iConnType
            If String.IsNullOrEmpty(sConn) Then sConn = g_sConn
            Select Case iConnType
                Case DB_TYPES.SQLSERVER
                    Return New SqlConnection(sConn)
                Case DB_TYPES.ODBC
                    Return New Odbc.OdbcConnection(sConn)
                Case Else
                    SyncLock s_oRegisterLock
                        If Not s_bFunctionsRegistered Then
                            SQLiteFunction.RegisterFunction(GetType(SQLiteNowFunction))
                            SQLiteFunction.RegisterFunction(GetType(SQLiteGetDateFunction))
                            SQLiteFunction.RegisterFunction(GetType(SQLiteDataLengthFunction))
                            s_bFunctionsRegistered = True
                        End If
                    End SyncLock
                    Dim c As New SQLiteConnection(sConn)
                    AddHandler c.StateChange, AddressOf ApplySQLiteModes
                    Return c
            End Select
        End Function

        ''' <summary>Sets the chosen SQLite modes on a connection that has just opened; a mode that is not a plain word is not sent.</summary>
        Private Sub ApplySQLiteModes(sender As Object, e As StateChangeEventArgs)
            If e.CurrentState <> ConnectionState.Open Then Return
            For Each kv In {New String() {"journal_mode", g_sSQLiteDBJournalMode}, New String() {"locking_mode", g_sSQLiteDBLockingMode}, New String() {"synchronous", g_sSQLiteDBSynchronousMode}}
                If Not Regex.IsMatch(kv(1), "^[A-Za-z0-9]+$") Then Continue For
                Using cmd = CType(sender, DbConnection).CreateCommand()
                    cmd.CommandText = "PRAGMA " & kv(0) & " = " & kv(1)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ''' <summary>
        ''' Rewrites the given SQL for SQLite where the dialects differ: "SELECT TOP n ..." becomes
        ''' "SELECT ... LIMIT n" (a subquery "(SELECT TOP n ...)" too), INFORMATION_SCHEMA.TABLES the list of tables (TABLE_NAME), N'text' 'text',
        ''' and a SQL Server batch of statements on lines of their own, with no semicolons, those
        ''' statements one after another.
        ''' </summary>
        Private Function AdaptSQL(sSQL As String, conn As DbConnection) As String
            If ConnTypeOf(conn) <> DB_TYPES.SQLITE OrElse sSQL Is Nothing Then Return sSQL
            sSQL = Regex.Replace(sSQL, "\bINFORMATION_SCHEMA\.TABLES\b", "(SELECT name AS TABLE_NAME FROM sqlite_master WHERE type = 'table')", RegexOptions.IgnoreCase)
            sSQL = Regex.Replace(sSQL, "\bN'", "'")
            If Not sSQL.Contains(";") Then
                sSQL = Regex.Replace(sSQL, "^\s*(?=(UPDATE|INSERT|DELETE|ALTER|CREATE|DROP)\b)", ";", RegexOptions.IgnoreCase Or RegexOptions.Multiline).TrimStart(";"c)
            End If
            sSQL = Regex.Replace(sSQL, "\(\s*SELECT\s+TOP\s+(\d+)\s+((?>[^()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!)))\)", "(SELECT $2 LIMIT $1)", RegexOptions.IgnoreCase)
            Dim m = Regex.Match(sSQL, "^\s*SELECT\s+TOP\s+(\d+)\s", RegexOptions.IgnoreCase)
            If m.Success AndAlso Not Regex.IsMatch(sSQL, "\bLIMIT\s+\d+\s*$", RegexOptions.IgnoreCase) Then
                Return "SELECT " & sSQL.Substring(m.Length) & " LIMIT " & m.Groups(1).Value
            End If
            Return sSQL
        End Function

        Public Function NewDbCommand(sSQL As String, conn As DbConnection, Optional trans As DbTransaction = Nothing) As DbCommand
            Dim cmd As DbCommand = conn.CreateCommand()
            cmd.CommandText = SQL_NOW(AdaptSQL(sSQL, conn), conn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            Return cmd
        End Function

        ''' <summary>A parameter for the engine iConnType (-1: the program's engine, g_iConnType); "id" is named "@id".</summary>
        Public Function NewDbParameter(sName As String, dbt As DbType, Optional oValue As Object = Nothing, Optional iConnType As DB_TYPES = -1) As DbParameter
            If iConnType <= DB_TYPES.NOT_SET Then iConnType = g_iConnType
            Dim p As DbParameter
            If iConnType = DB_TYPES.SQLSERVER Then
                p = New SqlParameter()
            Else
                p = New SQLiteParameter()
            End If
            p.ParameterName = If(sName.StartsWith("@"), sName, "@" & sName)
            p.DbType = dbt
            ' Times are stored as they are given, as plain text without a time-zone mark.
            If TypeOf oValue Is DateTime Then oValue = DateTime.SpecifyKind(CDate(oValue), DateTimeKind.Unspecified)
            p.Value = If(oValue, DBNull.Value)
            Return p
        End Function

        Public Sub AddNewDBParameter(cmd As DbCommand, sName As String, oValue As Object)
            Dim p = cmd.CreateParameter()
            p.ParameterName = sName
            p.Value = If(oValue, DBNull.Value)
            cmd.Parameters.Add(p)
        End Sub

        Public Function NewDbDataAdapter(sSQL As String, conn As DbConnection, Optional trans As DbTransaction = Nothing) As DbDataAdapter
            Dim cmd = NewDbCommand(sSQL, conn, trans)
            Dim da As DbDataAdapter
            If TypeOf conn Is SqlConnection Then
                da = New SqlDataAdapter(CType(cmd, SqlCommand))
            Else
                da = New SQLiteDataAdapter(CType(cmd, SQLiteCommand))
            End If
            Return da
        End Function

        ''' <summary>Closes a command and, unless it belongs to a caller's transaction, its connection.</summary>
        Public Sub CloseCmdAndConn(cmd As DbCommand, Optional conn As DbConnection = Nothing)
            If cmd IsNot Nothing Then cmd.Dispose()
            If conn IsNot Nothing AndAlso conn.State <> ConnectionState.Closed Then conn.Close()
        End Sub

        ''' <summary>
        ''' Runs fn with a connection of its own (conn Is Nothing) or the caller's; an own
        ''' connection is opened and closed here.
        ''' </summary>
        Private Function WithConnection(Of T)(conn As DbConnection, fn As Func(Of DbConnection, T)) As T
            Dim bOwn = conn Is Nothing
            If bOwn Then
                conn = NewDBConnection(g_sConn)
                conn.Open()
            ElseIf conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            Try
                Return fn(conn)
            Finally
                If bOwn Then conn.Dispose()
            End Try
        End Function

        Private Sub AddParams(cmd As DbCommand, lstParams As IEnumerable(Of DbParameter))
            If lstParams Is Nothing Then Return
            For Each p In lstParams
                Dim pc = cmd.CreateParameter()
                pc.ParameterName = p.ParameterName
                pc.DbType = p.DbType
                pc.Value = p.Value
                cmd.Parameters.Add(pc)
            Next
        End Sub

        ''' <summary>Runs a statement; returns the rows changed, or -1 with sErr set.</summary>
        Public Function ExecuteNonQuery(sSQL As String, Optional ByRef sErr As String = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional iTimeout As Integer = 0) As Integer
            Return ExecuteNonQuery(sSQL, Nothing, sErr, conn, trans, iTimeout)
        End Function

        Public Function ExecuteNonQuery(sSQL As String, lstParams As List(Of DbParameter), ByRef sErr As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional iTimeout As Integer = 0) As Integer
            Dim sLocalErr As String = ""
            Dim iRet = WithConnection(conn,
                Function(c)
                    Try
                        Using cmd = NewDbCommand(sSQL, c, trans)
                            If iTimeout > 0 Then cmd.CommandTimeout = iTimeout
                            AddParams(cmd, lstParams)
                            Return cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        sLocalErr = ex.Message & " SQL: " & sSQL
                        Return -1
                    End Try
                End Function)
            If iRet < 0 Then sErr = sLocalErr
            Return iRet
        End Function

        ''' <summary>Returns the first column of the first row; Nothing when there is none or it is NULL.</summary>
        Public Function ExecuteScalarQuery(sSQL As String, Optional sConn As String = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As Object
            Dim sLocalErr As String = ""
            Dim oRet = WithConnection(conn,
                Function(c)
                    Try
                        Using cmd = NewDbCommand(sSQL, c, trans)
                            Dim o = cmd.ExecuteScalar()
                            Return If(IsDBNull(o), Nothing, o)
                        End Using
                    Catch ex As Exception
                        sLocalErr = ex.Message & " SQL: " & sSQL
                        Return Nothing
                    End Try
                End Function)
            If sLocalErr <> "" Then sErr = sLocalErr
            Return oRet
        End Function

        Public Function GetDataTableBySQL(sSQL As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "", Optional iTimeout As Integer = -1) As DataTable
            Return GetDataTableBySQL(sSQL, Nothing, conn, trans, sErr, iTimeout)
        End Function

        ''' <summary>Fills a table from a query; Nothing with sErr set on failure.</summary>
        Public Function GetDataTableBySQL(sSQL As String, lstParams As List(Of DbParameter), Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "", Optional iTimeout As Integer = -1) As DataTable
            Dim sLocalErr As String = ""
            Dim dt = WithConnection(conn,
                Function(c)
                    Try
                        Using cmd = NewDbCommand(sSQL, c, trans)
                            If iTimeout > 0 Then cmd.CommandTimeout = iTimeout
                            AddParams(cmd, lstParams)
                            Using rdr = cmd.ExecuteReader()
                                ' Joins may repeat key columns or bring NULLs into them, so no constraints are kept.
                                Dim ds As New DataSet() With {.EnforceConstraints = False}
                                Dim t As New DataTable()
                                ds.Tables.Add(t)
                                t.Load(rdr)
                                ds.Tables.Remove(t)
                                Return t
                            End Using
                        End Using
                    Catch ex As Exception
                        sLocalErr = ex.Message & " SQL: " & sSQL
                        Return Nothing
                    End Try
                End Function)
            If dt Is Nothing Then sErr = sLocalErr
            Return dt
        End Function

        Public Function GetDataRowsBySQL(sSQL As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "", Optional iTimeout As Integer = -1) As DataRowCollection
            Return GetDataTableBySQL(sSQL, Nothing, conn, trans, sErr, iTimeout)?.Rows
        End Function

        Public Function GetDataRowsBySQL(sSQL As String, lstParams As List(Of DbParameter), Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "", Optional iTimeout As Integer = -1) As DataRowCollection
            Return GetDataTableBySQL(sSQL, lstParams, conn, trans, sErr, iTimeout)?.Rows
        End Function

        Public Function GetDataSetBySQL(sSQL As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As DataSet
            Dim dt = GetDataTableBySQL(sSQL, conn, trans, sErr)
            If dt Is Nothing Then Return Nothing
            Dim ds As New DataSet()
            dt.TableName = "Table" ' the name that a data adapter gives the first table it fills
            ds.Tables.Add(dt)
            Return ds
        End Function

        ''' <summary>The rows of sTable whose sField equals oValue (passed as a parameter).</summary>
        Public Function GetDataRows(sTable As String, sField As String, oValue As Object, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As DataRowCollection
            Dim lst As New List(Of DbParameter) From {NewDbParameter("@value", DbType.String, oValue)}
            Return GetDataRowsBySQL("SELECT * FROM " & sTable & " WHERE " & sField & " = @value", lst, conn, trans)
        End Function

        Public Function DoRecordsExist(sSQL As String, lstParams As List(Of DbParameter), Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As Boolean
            Dim rows = GetDataRowsBySQL(sSQL, lstParams, conn, trans, sErr)
            Return rows IsNot Nothing AndAlso rows.Count > 0
        End Function

        ''' <summary>True when the count query returns more than 0.</summary>
        Public Function DoAnyAdminsExist(sCountSQL As String) As Boolean
            Return modGeneral.NullToInteger(ExecuteScalarQuery(sCountSQL), 0) > 0
        End Function

        ''' <summary>One field of the row of sTable whose sIDField is iID; sDefault when there is none.</summary>
        Public Function GetFieldFromID(iID As Object, sTable As String, sField As String, Optional sConn As String = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional sIDField As String = "id", Optional sDefault As Object = "", Optional bIncludeDeleted As Boolean = False) As Object
            Dim lst As New List(Of DbParameter) From {NewDbParameter("@id", DbType.String, iID)}
            Dim rows = GetDataRowsBySQL("SELECT " & sField & " FROM " & sTable & " WHERE " & sIDField & " = @id", lst, conn, trans)
            If rows Is Nothing OrElse rows.Count = 0 OrElse IsDBNull(rows(0)(0)) Then Return sDefault
            Return rows(0)(0)
        End Function

        Public Function GetFieldFromDB(sTable As String, sWhere As String, sConn As String, sField As String, Optional oDefault As Object = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Object
            Dim rows = GetDataRowsBySQL("SELECT " & sField & " FROM " & sTable & If(String.IsNullOrWhiteSpace(sWhere), "", " WHERE " & sWhere), conn, trans)
            If rows Is Nothing OrElse rows.Count = 0 OrElse IsDBNull(rows(0)(0)) Then Return oDefault
            Return rows(0)(0)
        End Function

        ''' <summary>sReturnField of the sTable row whose name is sName, e.g. a setting's value.</summary>
        Public Function GetFieldFromField(sName As String, sTable As String, sReturnField As String, Optional oDefault As Object = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Object
            Dim lst As New List(Of DbParameter) From {NewDbParameter("@name", DbType.String, sName)}
            Dim rows = GetDataRowsBySQL("SELECT " & sReturnField & " FROM " & sTable & " WHERE name = @name", lst, conn, trans)
            If rows Is Nothing OrElse rows.Count = 0 OrElse IsDBNull(rows(0)(0)) Then Return oDefault
            Return rows(0)(0)
        End Function

        ''' <summary>The id of the first sTable row whose sField equals sValue; iDefault when there is none.</summary>
        Public Function GetIDFromField(sValue As String, sTable As String, sField As String, Optional iDefault As Integer = -1, Optional bCaseSensitive As Boolean = False, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional bIncludeDeleted As Boolean = False) As Integer
            Dim lst As New List(Of DbParameter) From {NewDbParameter("@value", DbType.String, sValue)}
            Dim sSQL = "SELECT id FROM " & sTable & " WHERE " & If(bCaseSensitive, sField & " = @value", "LOWER(" & sField & ") = LOWER(@value)")
            If Not bIncludeDeleted Then sSQL &= " AND deleted_at IS NULL"
            Dim rows = GetDataRowsBySQL(sSQL, lst, conn, trans)
            If rows Is Nothing OrElse rows.Count = 0 Then Return iDefault
            Return modGeneral.NullToInteger(rows(0)(0), iDefault)
        End Function

        ''' <summary>Inserts one row with the values as parameters; with bGetNewID, iNewID gets its id.</summary>
        Public Function InsertRecord(lstFields As List(Of String), lstValues As List(Of Object), sTable As String, sConn As String, Optional iTimeout As Integer = 0, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "", Optional bGetNewID As Boolean = False, Optional ByRef iNewID As Integer = -1) As Boolean
            Dim lstParams As New List(Of DbParameter)
            Dim lstNames As New List(Of String)
            For i = 0 To lstFields.Count - 1
                lstNames.Add("@p" & i)
                lstParams.Add(NewParam("@p" & i, lstValues(i)))
            Next
            Dim sSQL = "INSERT INTO " & sTable & " (" & String.Join(",", lstFields) & ") VALUES (" & String.Join(",", lstNames) & ")"
            Dim sLocalErr As String = ""
            Dim iID = WithConnection(conn,
                Function(c)
                    Try
                        Using cmd = NewDbCommand(sSQL, c, trans)
                            AddParams(cmd, lstParams)
                            cmd.ExecuteNonQuery()
                        End Using
                        If Not bGetNewID Then Return 0
                        Using cmd = NewDbCommand(SQL_LAST_INSERTED_IDENTITY(c), c, trans)
                            Return modGeneral.NullToInteger(cmd.ExecuteScalar(), -1)
                        End Using
                    Catch ex As Exception
                        sLocalErr = ex.Message & " SQL: " & sSQL
                        Return -1
                    End Try
                End Function)
            If iID < 0 Then
                sErr = sLocalErr
                Return False
            End If
            If bGetNewID Then iNewID = iID
            Return True
        End Function

        ''' <summary>Updates the rows that sWhere (e.g. "WHERE id = 4") selects, with the values as parameters; with bLogErrors a failure is also logged.</summary>
        Public Function UpdateRecord(lstFields As List(Of String), lstValues As List(Of Object), sTable As String, sConn As String, sWhere As String, Optional ByRef iRowsChanged As Integer = 0, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "", Optional bLogErrors As Boolean = False) As Boolean
            Dim lstParams As New List(Of DbParameter)
            Dim lstSets As New List(Of String)
            For i = 0 To lstFields.Count - 1
                lstSets.Add(lstFields(i) & " = @p" & i)
                lstParams.Add(NewParam("@p" & i, lstValues(i)))
            Next
            If Not sWhere.TrimStart().StartsWith("WHERE", StringComparison.OrdinalIgnoreCase) Then sWhere = " WHERE " & sWhere
            Dim iRet = ExecuteNonQuery("UPDATE " & sTable & " SET " & String.Join(", ", lstSets) & " " & sWhere.Trim(), lstParams, sErr, conn, trans)
            If iRet < 0 Then
                If bLogErrors AndAlso m_writeLogDelegate IsNot Nothing Then m_writeLogDelegate(sErr, LOG_TYPE.ERR, LOG_SOURCE.DATABASE)
                Return False
            End If
            iRowsChanged = iRet
            Return True
        End Function

        Private Function NewParam(sName As String, oValue As Object) As DbParameter
            Dim p = NewDbParameter(sName, DbType.Object, oValue)
            If TypeOf oValue Is DateTime Then p.DbType = DbType.DateTime
            If TypeOf oValue Is Byte() Then p.DbType = DbType.Binary
            If TypeOf oValue Is String Then p.DbType = DbType.String
            Return p
        End Function

        ''' <summary>Fills a combo or list box with the rows of a query "SELECT id, name ...": the text is the other column, the ID the id.</summary>
        Public Sub FillComboOrListFromDbCmd(ctl As Object, sSQL As String, conn As DbConnection)
            Dim dt = GetDataTableBySQL(sSQL, conn)
            If dt Is Nothing Then Return
            Dim iText = If(dt.Columns.Count > 1 AndAlso dt.Columns(0).ColumnName.Equals("id", StringComparison.OrdinalIgnoreCase), 1, 0)
            For Each dr As DataRow In dt.Rows
                ctl.Items.Add(New Forms.ItemWithID(NullToString(dr(iText)), NullToString(dr("id"))))
            Next
        End Sub

        ''' <summary>
        ''' Fills a combo or list box from a query with columns id and sDisplayField: cleared first
        ''' with bClear, a blank entry first with bAddBlank, an "all" and a "none" entry (id -1 and 0)
        ''' first with bAddAll / bAddNone, then the entry of id iSelectID, or else of text sSelectText, selected.
        ''' </summary>
        Public Sub FillComboBoxFromDB(ctl As Object, sSQL As String, sSelectText As String, bAddBlank As Boolean, iSelectID As Integer, bClear As Boolean, sDisplayField As String,
                                      conn As DbConnection, trans As DbTransaction, bAddAll As Boolean, bAddNone As Boolean, sAllText As String, sNoneText As String)
            If bClear Then ctl.Items.Clear()
            If bAddBlank Then ctl.Items.Add(New Forms.ItemWithID("", ""))
            If bAddAll Then ctl.Items.Add(New Forms.ItemWithID(sAllText, "-1"))
            If bAddNone Then ctl.Items.Add(New Forms.ItemWithID(sNoneText, "0"))
            Dim dt = GetDataTableBySQL(sSQL, conn, trans)
            If dt Is Nothing Then Return
            For Each dr As DataRow In dt.Rows
                Dim itm As New Forms.ItemWithID(NullToString(dr(sDisplayField)), NullToString(dr("id")))
                Dim i As Integer = ctl.Items.Add(itm)
                If (iSelectID <> -1 AndAlso itm.ID = CStr(iSelectID)) OrElse (iSelectID = -1 AndAlso sSelectText <> "" AndAlso itm.ToString() = sSelectText) Then ctl.SelectedIndex = i
            Next
        End Sub

        ''' <summary>The query that returns the id of the row last inserted on conn.</summary>
        Public Function SQL_LAST_INSERTED_IDENTITY(conn As DbConnection) As String
            If ConnTypeOf(conn) = DB_TYPES.SQLSERVER Then Return "SELECT SCOPE_IDENTITY()"
            Return "SELECT last_insert_rowid()"
        End Function

        ''' <summary>The current UTC time, of unspecified kind so that it is stored without a time-zone mark.</summary>
        Public Function UtcNowForDBInsert() As DateTime
            Return DateTime.SpecifyKind(DateTime.UtcNow, DateTimeKind.Unspecified)
        End Function

        ''' <summary>The SQL expression of a user's full name, "last, first".</summary>
        Public Function GetSQLForFullName() As String
            If g_iConnType = DB_TYPES.SQLSERVER Then Return "(users.last_name + ', ' + users.first_name)"
            Return "(users.last_name || ', ' || users.first_name)"
        End Function

        Public Function NullToLong(o As Object, Optional lDefault As Long = 0) As Long
            Dim l As Long
            If o Is Nothing OrElse IsDBNull(o) OrElse Not Long.TryParse(o.ToString(), l) Then Return lDefault
            Return l
        End Function

        ''' <summary>The CREATE statement of a table, or "" when it does not exist.</summary>
        Public Function GetTableSchema(sTable As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As String
            Dim lst As New List(Of DbParameter) From {NewDbParameter("@name", DbType.String, sTable)}
            Dim bSqlServer = If(conn Is Nothing, g_iConnType, ConnTypeOf(conn)) = DB_TYPES.SQLSERVER
            Dim sSQL = If(bSqlServer,
                "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @name",
                "SELECT sql FROM sqlite_master WHERE type IN ('table','view') AND LOWER(name) = LOWER(@name)")
            Return modGeneral.NullToString(GetFieldOrNothing(GetDataRowsBySQL(sSQL, lst, conn, trans)), "")
        End Function

        Private Function GetFieldOrNothing(rows As DataRowCollection) As Object
            If rows Is Nothing OrElse rows.Count = 0 Then Return Nothing
            Return rows(0)(0)
        End Function

        ''' <summary>The column names of a table.</summary>
        Public Function GetTableFieldsList(sTable As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As List(Of String)
            Dim lst As New List(Of String)
            Dim dt = GetDataTableBySQL("SELECT * FROM " & sTable & " WHERE 1 = 0", conn, trans)
            If dt IsNot Nothing Then
                For Each col As DataColumn In dt.Columns
                    lst.Add(col.ColumnName)
                Next
            End If
            Return lst
        End Function

        ''' <summary>
        ''' Creates a table from g_htTableCreateStatements when it is missing. When it exists, the
        ''' columns of dictRenameFields (old name to new name) are renamed, those of lstDropFields
        ''' dropped, and the columns of the statement that it lacks are added. False with sErr set
        ''' on failure.
        ''' </summary>
        Public Function CreateTableIfNecessary(sTable As String, ByRef sErr As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing,
                                               Optional dictRenameFields As Dictionary(Of String, String) = Nothing, Optional lstDropFields As List(Of String) = Nothing) As Boolean
            Dim sCreate = CStr(g_htTableCreateStatements(sTable))
            If sCreate Is Nothing Then
                sErr = "No create statement for table " & sTable
                Return False
            End If
            If GetTableSchema(sTable, conn, trans) = "" Then
                Return ExecuteNonQuery("CREATE TABLE " & sTable & " " & sCreate, sErr, conn, trans) >= 0
            End If
            Dim lstExisting = GetTableFieldsList(sTable, conn, trans)
            Dim bSqlServer = If(conn Is Nothing, g_iConnType, ConnTypeOf(conn)) = DB_TYPES.SQLSERVER
            If dictRenameFields IsNot Nothing Then
                For Each kv In dictRenameFields
                    If Not lstExisting.Contains(kv.Key, StringComparer.OrdinalIgnoreCase) OrElse lstExisting.Contains(kv.Value, StringComparer.OrdinalIgnoreCase) Then Continue For
                    Dim sSQL = If(bSqlServer, "EXEC sp_rename '" & sTable & "." & kv.Key & "', '" & kv.Value & "', 'COLUMN'",
                                  "ALTER TABLE " & sTable & " RENAME COLUMN " & kv.Key & " TO " & kv.Value)
                    If ExecuteNonQuery(sSQL, sErr, conn, trans) < 0 Then Return False
                Next
            End If
            If lstDropFields IsNot Nothing Then
                For Each sField In lstDropFields
                    If lstExisting.Contains(sField, StringComparer.OrdinalIgnoreCase) AndAlso ExecuteNonQuery("ALTER TABLE " & sTable & " DROP COLUMN " & sField, sErr, conn, trans) < 0 Then Return False
                Next
            End If
            lstExisting = GetTableFieldsList(sTable, conn, trans)
            For Each sColumn In SplitColumnDefinitions(sCreate)
                Dim sName = sColumn.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)(0)
                If lstExisting.Contains(sName, StringComparer.OrdinalIgnoreCase) Then Continue For
                If Regex.IsMatch(sColumn, "^(PRIMARY|UNIQUE|FOREIGN|CONSTRAINT|CHECK)\b", RegexOptions.IgnoreCase) Then Continue For
                If ExecuteNonQuery("ALTER TABLE " & sTable & " ADD " & sColumn, sErr, conn, trans) < 0 Then Return False
            Next
            Return True
        End Function

        ''' <summary>Splits "(a INT, b VARCHAR(5), ...)" into its column definitions.</summary>
        Private Function SplitColumnDefinitions(sCreate As String) As List(Of String)
            Dim s = sCreate.Trim()
            If s.StartsWith("(") AndAlso s.EndsWith(")") Then s = s.Substring(1, s.Length - 2)
            Dim lst As New List(Of String)
            Dim iDepth = 0, iStart = 0
            For i = 0 To s.Length - 1
                Select Case s(i)
                    Case "("c : iDepth += 1
                    Case ")"c : iDepth -= 1
                    Case ","c
                        If iDepth = 0 Then
                            lst.Add(s.Substring(iStart, i - iStart).Trim())
                            iStart = i + 1
                        End If
                End Select
            Next
            lst.Add(s.Substring(iStart).Trim())
            lst.RemoveAll(Function(x) x = "")
            Return lst
        End Function

        ''' <summary>Adds an index to g_lstTablesIndexes; an empty name becomes table_fields.</summary>
        Public Sub DBIndexAddStandard(sName As String, sTable As String, sFields As String, Optional sWhere As String = "", Optional bUnique As Boolean = False)
            If String.IsNullOrEmpty(sName) Then sName = sTable & "_" & sFields.Replace(",", "_").Replace(" ", "")
            If g_lstTablesIndexes.Exists(Function(x) String.Equals(x.Name, sName, StringComparison.OrdinalIgnoreCase)) Then Return
            g_lstTablesIndexes.Add(New DBIndexInfo With {.Name = sName, .Table = sTable, .Fields = sFields, .Where = sWhere, .Unique = bUnique})
        End Sub

        ''' <summary>Creates an index unless it exists; a missing table is skipped.</summary>
        Public Function RunCreateIndex(dbi As DBIndexInfo, conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
            If GetTableSchema(dbi.Table, conn, trans) = "" Then Return True
            Dim sSQL = "CREATE " & If(dbi.Unique, "UNIQUE ", "") & "INDEX IF NOT EXISTS " & dbi.Name & " ON " & dbi.Table & " (" & dbi.Fields & ")" & If(String.IsNullOrEmpty(dbi.Where), "", " WHERE " & dbi.Where)
            If ConnTypeOf(conn) = DB_TYPES.SQLSERVER Then
                sSQL = "IF NOT EXISTS (SELECT * FROM sys.indexes WHERE name = @name) " & sSQL.Replace("IF NOT EXISTS ", "")
            End If
            Return ExecuteNonQuery(sSQL, New List(Of DbParameter) From {NewDbParameter("@name", DbType.String, dbi.Name, ConnTypeOf(conn))}, sErr, conn, trans) >= 0
        End Function

        ''' <summary>Records a table's version: an extended property on SQL Server, a row of table "versions" on SQLite.</summary>
        Public Function AddOrUpdateExtendedPropertyDBVersion(sTable As String, oVersion As Object, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Boolean
            Dim sErr As String = ""
            Dim lst As New List(Of DbParameter) From {NewDbParameter("@name", DbType.String, sTable), NewDbParameter("@version", DbType.String, CStr(oVersion))}
            If If(conn Is Nothing, g_iConnType, ConnTypeOf(conn)) = DB_TYPES.SQLSERVER Then
                Return ExecuteNonQuery("IF EXISTS (SELECT * FROM sys.extended_properties WHERE major_id = OBJECT_ID(@name) AND name = 'DBVersion') " &
                    "EXEC sp_updateextendedproperty 'DBVersion', @version, 'SCHEMA', 'dbo', 'TABLE', @name ELSE " &
                    "EXEC sp_addextendedproperty 'DBVersion', @version, 'SCHEMA', 'dbo', 'TABLE', @name", lst, sErr, conn, trans) >= 0
            End If
            If ExecuteNonQuery("CREATE TABLE IF NOT EXISTS versions (name VARCHAR(255) PRIMARY KEY, version VARCHAR(55))", sErr, conn, trans) < 0 Then Return False
            Return ExecuteNonQuery("INSERT OR REPLACE INTO versions (name, version) VALUES (@name, @version)", lst, sErr, conn, trans) >= 0
        End Function

        ''' <summary>Runs a database step; an exception counts as failure.</summary>
        Public Function executeDbFunction(fn As Func(Of Boolean), Optional bLogErrors As Boolean = True) As Boolean
            Try
                Return fn()
            Catch ex As Exception
                If bLogErrors AndAlso m_writeLogDelegate IsNot Nothing Then m_writeLogDelegate(ex.Message, LOG_TYPE.ERR, LOG_SOURCE.DATABASE)
                Return False
            End Try
        End Function

    End Module

    ''' <summary>One index that RunCreateIndex makes.</summary>
    Public Class DBIndexInfo
        Public Name As String
        Public Table As String
        Public Fields As String
        Public Where As String
        Public Unique As Boolean
    End Class

End Namespace
