Imports System.Data
Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities

' The steps of modDatabaseXPE that CreateDatabaseTables and CreateTableStatementsSQLite call.
Partial Friend Module modDatabaseXPE

    ''' <summary>Drops the triggers on table user_occupancy (SQLite), so that its columns can be altered.</summary>
    Public Sub OccupancyTriggersDrop(clsDb As cDb, conn As DbConnection, trans As DbTransaction, ByRef sErr As String)
        If g_iConnType <> DB_TYPES.SQLITE Then Return
        Dim rows = GetDataRowsBySQL("SELECT name FROM sqlite_master WHERE type = 'trigger' AND tbl_name = 'user_occupancy'", conn, trans, sErr)
        If rows Is Nothing Then Return
        For Each dr As DataRow In rows
            ExecuteNonQuery("DROP TRIGGER IF EXISTS " & modGeneral.NullToString(dr("name")), sErr, conn, trans)
        Next
    End Sub

    ''' <summary>The XPTrack tables. Their definitions are not part of this code base, so none is added.</summary>
    Private Sub AddXPTrackTables()
    End Sub

End Module
