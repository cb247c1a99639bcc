' Holds module-wide state for database work: a schema version limit, a progress callback with
' flags, and two helpers. One loads live UDF rows as UDFData objects in display order; the other
' renders bytes as hex text.
Imports System.Data.Common
Imports DataManagerBase
Imports Newtonsoft.Json
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Encryption
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports XPressEntry

Partial Module modDatabaseXPE

    Public Const CURRENTMAXDBVERSION As Integer = 341

    Public modDatabaseUpdateSplashStatusCallback As modDatabase.UpdateSplashStatusDelegate
    Public g_bRunCreateTableStatements As Boolean = False
    Public g_bMigrationCancelled As Boolean = False
    Dim bJustChecking As Boolean = False

    ''' <summary>
    ''' Does nothing when no callback is assigned, so callers can report progress unconditionally.
    ''' </summary>
    Private Sub UpdateSplashStatus(ByVal sMsg As String)
        If (modDatabaseUpdateSplashStatusCallback IsNot Nothing) Then
            modDatabaseUpdateSplashStatusCallback.Invoke(sMsg)
        End If
    End Sub

    Public Function GetListOfUDFs(ByVal conn As DbConnection, ByVal trans As DbTransaction) As List(Of UDFData)
        Dim list = New List(Of UDFData)
        Dim sql = "SELECT * FROM udfs WHERE deleted_at IS NULL ORDER BY display_index asc"
        Dim sError As String = ""

        Dim dt = GetDataTableBySQL(sql, conn, trans, sError)
        ' A query that yields Nothing leaves the list empty instead of raising an error.
        If dt IsNot Nothing Then
            For Each oRow As DataRow In dt.Rows
                list.Add(New UDFData(oRow))
            Next
        End If

        Return list
    End Function

    Public Function BytesToHex(ByVal arr() As Byte, Optional ByVal bUpperCase As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder

        For Each bVal In arr
            ' Each byte becomes exactly two digits, so bytes 10 and 255 give "0AFF", then "0aff"
            ' by default.
            sb.AppendFormat("{0:X2}", bVal)
        Next

        Dim res As String
        If bUpperCase Then
            res = sb.ToString.ToUpper
        Else
            res = sb.ToString.ToLower
        End If

        Return res
    End Function


End Module
