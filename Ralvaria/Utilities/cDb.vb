Imports System.Data
Imports System.Data.Common
Imports Ralvaria.DatabaseSync
Imports Ralvaria.DatabaseSync.modDatabase

Namespace Ralvaria.Utilities

    ''' <summary>A database of its own connection string and engine, with the query helpers of modDatabase.</summary>
    Public Class cDb
        ''' <summary>
        ''' Every connection that CreateDbConnection and Run open uses this string; it is fixed at
        ''' construction.
        ''' </summary>
        Private ReadOnly m_sConn As String
        ''' <summary>
        ''' The engine handed to NewDBConnection together with m_sConn; it stays SQLITE unless the
        ''' constructor finds a matching provider name.
        ''' </summary>
        Private ReadOnly m_iType As DB_TYPES

        ''' <param name="sConnTypeName">The engine's name as GetDbConnNameType gives it.</param>
        Public Sub New(sConn As String, sConnTypeName As String)
            m_sConn = sConn
            ' SQLITE is the fallback. A name that matches no engine leaves it in place, and
            ' NOT_SET is excluded below, so it can never be chosen.
            m_iType = DB_TYPES.SQLITE
            ' Each engine is turned back into its provider name and compared ignoring case, so
            ' "system.data.odbc" selects ODBC. The loop does not stop at a match, so when several
            ' engines share a name, the last one in enum order wins.
            For Each t As DB_TYPES In [Enum].GetValues(GetType(DB_TYPES))
                If String.Equals(GetDbConnNameType(t), sConnTypeName, StringComparison.OrdinalIgnoreCase) AndAlso t <> DB_TYPES.NOT_SET Then m_iType = t
            Next
        End Sub

        ''' <summary>The ADO.NET provider name of an engine.</summary>
        Public Shared Function GetDbConnNameType(iType As DB_TYPES) As String
            ' Case Else covers SQLITE and any engine not listed, so each of them gives the SQLite
            ' provider name. NOT_SET gives an empty name, which the constructor never selects.
            Select Case iType
                Case DB_TYPES.SQLSERVER : Return "System.Data.SqlClient"
                Case DB_TYPES.MYSQL : Return "MySql.Data.MySqlClient"
                Case DB_TYPES.ODBC : Return "System.Data.Odbc"
                Case DB_TYPES.NOT_SET : Return ""
                Case Else : Return "System.Data.SQLite"
            End Select
        End Function

        Public ReadOnly Property ConnectionString As String
            Get
                Return m_sConn
            End Get
        End Property

        ''' <summary>The current time as the database stores it.</summary>
        Public Shared Function UtcNowForDBInsert() As DateTime
            Return modDatabase.UtcNowForDBInsert()
        End Function

        Public Function CreateDbConnection() As DbConnection
            ' Both callers here, Run and TestConnection, open the returned connection themselves
            ' and dispose of it with Using. Whoever calls this owns the connection.
            Return NewDBConnection(m_sConn, m_iType)
        End Function

        ''' <summary>A new connection; Nothing, with sErr set, when it cannot be made.</summary>
        Public Function CreateDbConnection(ByRef sErr As String) As DbConnection
            ' Any exception while building the connection becomes Nothing plus its message, so the
            ' caller must test for Nothing before calling Open.
            Try
                Return CreateDbConnection()
            Catch ex As Exception
                sErr = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' This is the shared path of every query helper. Given the caller's connection, fn runs on
        ''' it as it is and the caller keeps ownership; a trans passed beside it must belong to that
        ''' connection. Without one, a fresh connection is opened for this call only and disposed
        ''' when fn returns or throws. Exceptions from Open or fn are not caught here.
        ''' </summary>
        Private Function Run(Of T)(conn As DbConnection, fn As Func(Of DbConnection, T)) As T
            If conn IsNot Nothing Then Return fn(conn)
            Using c = CreateDbConnection()
                c.Open()
                Return fn(c)
            End Using
        End Function

        Public Function NewDbCommand(sSQL As String, conn As DbConnection, Optional trans As DbTransaction = Nothing) As DbCommand
            Return modDatabase.NewDbCommand(sSQL, conn, trans)
        End Function

        Public Function NewDbParameter(sName As String, dbt As DbType, Optional oValue As Object = Nothing, Optional iSize As Integer = -1) As DbParameter
            Return modDatabase.NewDbParameter(sName, dbt, oValue, iSize)
        End Function

        Public Function ExecuteScalarQuery(sSQL As String, Optional sConn As String = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As Object
            ' A ByRef parameter cannot be used inside a lambda, so the error goes through this
            ' local. It is copied to sErr only when not empty, which leaves the caller's text
            ' alone on success.
            Dim sLocalErr As String = ""
            Dim o = Run(conn, Function(c) modDatabase.ExecuteScalarQuery(sSQL, "", c, trans, sLocalErr))
            If sLocalErr <> "" Then sErr = sLocalErr
            Return o
        End Function

        ''' <summary>The first column of the first row of a query with parameters; Nothing when there is none.</summary>
        Public Function ExecuteScalarQuery(sSQL As String, lstParams As List(Of DbParameter), Optional sConn As String = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As Object
            ' No scalar command is used here: the query runs as a table and row 0, column 0 is
            ' taken.
            Dim dt = GetDataTableBySQL(sSQL, lstParams, conn, trans, sErr)
            ' A failed query (dt is Nothing and sErr is set), an empty result and a DBNull cell
            ' all give Nothing, so the caller cannot tell them apart by the return value.
            If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return Nothing
            Return dt.Rows(0)(0)
        End Function

        Public Function GetDataTableBySQL(sSQL As String, lstParams As List(Of DbParameter), Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As DataTable
            Dim sLocalErr As String = ""
            Dim dt = Run(conn, Function(c) modDatabase.GetDataTableBySQL(sSQL, lstParams, c, trans, sLocalErr))
            If sLocalErr <> "" Then sErr = sLocalErr
            Return dt
        End Function

        ''' <summary>The rows changed; -1 when the statement fails.</summary>
        Public Function ExecuteNonQuery(sSQL As String, Optional ByRef sErr As String = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Integer
            Dim sLocalErr As String = ""
            Dim iRet = Run(conn, Function(c) modDatabase.ExecuteNonQuery(sSQL, sLocalErr, c, trans))
            ' Here the error is copied only when the count is negative, not whenever the text is
            ' non-empty. A message left by a statement that succeeded therefore does not reach the
            ' caller.
            If iRet < 0 Then sErr = sLocalErr
            Return iRet
        End Function

        ''' <summary>Updates the rows that sWhere selects (values as parameters): the rows changed, -1 when it fails.</summary>
        Public Function UpdateRecord(lstFields As List(Of String), lstValues As List(Of Object), sTable As String, sConn As String, sWhere As String, Optional iTimeout As Integer = 0, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "", Optional bLogErrors As Boolean = False) As Integer
            ' iRows is a local so that the lambda can pass it to modDatabase.UpdateRecord. Its
            ' count is returned only when that call returns True; otherwise the result is -1.
            Dim iRows As Integer = 0
            Dim sLocalErr As String = ""
            Dim bOK = Run(conn, Function(c) modDatabase.UpdateRecord(lstFields, lstValues, sTable, sConn, sWhere, iRows, c, trans, sLocalErr, bLogErrors))
            If Not bOK Then sErr = sLocalErr
            Return If(bOK, iRows, -1)
        End Function

        Public Function GetFieldFromID(iID As Object, sTable As String, sField As String, Optional sConn As String = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Object
            Return Run(conn, Function(c) modDatabase.GetFieldFromID(iID, sTable, sField, sConn, c, trans))
        End Function

        Public Function GetIDFromField(sValue As String, sTable As String, sField As String, Optional iDefault As Integer = -1, Optional bCaseSensitive As Boolean = False, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional bIncludeDeleted As Boolean = False) As Integer
            Return Run(conn, Function(c) modDatabase.GetIDFromField(sValue, sTable, sField, iDefault, bCaseSensitive, c, trans, bIncludeDeleted))
        End Function

        Public Function GetDataTableBySQL(sSQL As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As DataTable
            Dim sLocalErr As String = ""
            Dim dt = Run(conn, Function(c) modDatabase.GetDataTableBySQL(sSQL, c, trans, sLocalErr))
            If sLocalErr <> "" Then sErr = sLocalErr
            Return dt
        End Function

        Public Function GetDataRowsBySQL(sSQL As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As DataRowCollection
            ' The null-conditional turns a failed query into Nothing instead of an exception, so
            ' callers test for Nothing rather than for an empty collection.
            Return GetDataTableBySQL(sSQL, conn, trans, sErr)?.Rows
        End Function

        ''' <summary>sReturnField of the sTable row whose sField (a record's external_id unless named) is sValue; oDefault when there is none.</summary>
        Public Function GetFieldFromField(sValue As String, sTable As String, sReturnField As String, Optional oDefault As Object = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional sField As String = "external_id") As Object
            ' Reuses modDatabase.GetFieldFromID with sField as the lookup column. For example,
            ' GetFieldFromField("E42", sTable, "name") gives the name of the row whose external_id
            ' is "E42", or "" when there is none.
            Return Run(conn, Function(c) modDatabase.GetFieldFromID(sValue, sTable, sReturnField, "", c, trans, sField, oDefault))
        End Function

        Public Function TestConnection(ByRef sErr As String) As Boolean
            ' Opens and at once disposes a connection of its own, so it does not use any
            ' connection held elsewhere. Any exception, whether from building the connection or
            ' from Open, becomes False with its message.
            Try
                Using c = CreateDbConnection()
                    c.Open()
                End Using
                Return True
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End Function
    End Class

End Namespace
