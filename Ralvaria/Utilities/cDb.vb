Imports System.Data
Imports System.Data.Common
Imports Ralvaria.DatabaseSync
Imports Ralvaria.DatabaseSync.modDatabase

Namespace Ralvaria.Utilities

    ''' <summary>A database of its own connection string and engine, with the query helpers of modDatabase.</summary>
    Public Class cDb
        Private ReadOnly m_sConn As String
        Private ReadOnly m_iType As DB_TYPES

        ''' <param name="sConnTypeName">The engine's name as GetDbConnNameType gives it.</param>
        Public Sub New(sConn As String, sConnTypeName As String)
            m_sConn = sConn
            m_iType = DB_TYPES.SQLITE
            For Each t As DB_TYPES In [Enum].GetValues(GetType(DB_TYPES))
                If String.Equals(GetDbConnNameType(t), sConnTypeName, StringComparison.OrdinalIgnoreCase) AndAlso t <> DB_TYPES.NOT_SET Then m_iType = t
            Next
        End Sub

        ''' <summary>The ADO.NET provider name of an engine.</summary>
        Public Shared Function GetDbConnNameType(iType As DB_TYPES) As String
            Select Case iType
                Case DB_TYPES.SQLSERVER : Return "System.Data.SqlClient"
                Case DB_TYPES.MYSQL : Return "MySql.Data.MySqlClient"
                Case DB_TYPES.ODBC : Return "System.Data.Odbc"
                Case DB_TYPES.NOT_SET : Return ""
                Case Else : Return "System.Data.SQLite"
            End Select
        End Function

        Public Function CreateDbConnection() As DbConnection
            Return NewDBConnection(m_sConn, m_iType)
        End Function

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
            Dim sLocalErr As String = ""
            Dim o = Run(conn, Function(c) modDatabase.ExecuteScalarQuery(sSQL, "", c, trans, sLocalErr))
            If sLocalErr <> "" Then sErr = sLocalErr
            Return o
        End Function

        Public Function GetDataTableBySQL(sSQL As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As DataTable
            Dim sLocalErr As String = ""
            Dim dt = Run(conn, Function(c) modDatabase.GetDataTableBySQL(sSQL, c, trans, sLocalErr))
            If sLocalErr <> "" Then sErr = sLocalErr
            Return dt
        End Function

        Public Function GetDataRowsBySQL(sSQL As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As DataRowCollection
            Return GetDataTableBySQL(sSQL, conn, trans, sErr)?.Rows
        End Function

        Public Function GetFieldFromField(sName As String, sTable As String, sReturnField As String, Optional oDefault As Object = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Object
            Return Run(conn, Function(c) modDatabase.GetFieldFromField(sName, sTable, sReturnField, oDefault, c, trans))
        End Function

        Public Function TestConnection(ByRef sErr As String) As Boolean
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
