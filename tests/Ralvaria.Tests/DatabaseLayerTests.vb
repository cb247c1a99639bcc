Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities
Imports XPressEntry
Imports Xunit

Public Class DatabaseLayerTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own temporary SQLite file.
    ''' The shared table-definition list is also cleared and left holding only the settings
    ''' definition, so no earlier test's entries carry over.
    ''' </summary>
    Public Sub New()
        g_sConn = "Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), "ral_" & Guid.NewGuid().ToString("N") & ".db3")
        g_iConnType = DB_TYPES.SQLITE
        g_htTableCreateStatements.Clear()
        g_htTableCreateStatements("settings") = "(id INTEGER PRIMARY KEY, name VARCHAR(255) UNIQUE, value TEXT, created_at TICKS, updated_at TICKS, deleted_at TICKS)"
    End Sub

    <Fact>
    Public Sub SqlServerDialect_RunsOnSQLite()
        Dim sErr As String = ""
        Assert.True(CreateTableIfNecessary("settings", sErr), sErr)
        ' Both inserts are written in SQL Server style (NOW(), GETDATE(), the N'' prefix) and must
        ' each report one row changed on SQLite.
        Assert.Equal(1, ExecuteNonQuery("INSERT INTO settings (name, value, created_at) VALUES ('a', '1', NOW())", sErr))
        Assert.Equal(1, ExecuteNonQuery("INSERT INTO settings (name, value, created_at) VALUES (N'b', '2', GETDATE())", sErr))
        ' TOP 1 has to limit the result to one row even though two rows exist.
        Assert.Equal(1, GetDataTableBySQL("SELECT TOP 1 name FROM settings ORDER BY name", sErr:=sErr).Rows.Count)
        Assert.Equal("settings", ExecuteScalarQuery("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'settings'"))
        ' The NOW() value must come back as text starting with today's UTC date, even though the
        ' column is declared as TICKS.
        Assert.StartsWith(DateTime.UtcNow.ToString("yyyy-MM-dd"), CStr(ExecuteScalarQuery("SELECT created_at FROM settings WHERE name = 'a'")))
        Assert.Null(ExecuteScalarQuery("SELECT deleted_at FROM settings WHERE name = 'a'"))
        ' Two statements separated by a line feed run in one call, and the count is their sum: 1 +
        ' 1 = 2. For row 'b', 'b' || 'cd' gives 'bcd', and its DATALENGTH is 3.
        Assert.Equal(2, ExecuteNonQuery("UPDATE settings SET value = 'x' WHERE name = 'a'" & vbLf & "UPDATE settings SET value = DATALENGTH(name || 'cd') WHERE name = 'b'", sErr))
        Assert.Equal("3", CStr(ExecuteScalarQuery("SELECT value FROM settings WHERE name = 'b'")))
    End Sub

    <Fact>
    Public Sub SQLiteModesChosenAtStartUp_ApplyToEachConnectionButNoOtherSQL()
        g_sSQLiteDBJournalMode = "WAL"
        g_sSQLiteDBSynchronousMode = "OFF; DROP TABLE settings"
        Try
            Dim sErr As String = ""
            CreateTableIfNecessary("settings", sErr)
            Assert.Equal("wal", CStr(ExecuteScalarQuery("PRAGMA journal_mode")))
            Assert.Equal("settings", CStr(ExecuteScalarQuery("SELECT name FROM sqlite_master WHERE name = 'settings'")))
        Finally
            ' The modes are shared globals, so they are reset even when an assertion fails and
            ' cannot leak into other tests.
            g_sSQLiteDBJournalMode = ""
            g_sSQLiteDBSynchronousMode = ""
        End Try
    End Sub

    <Fact>
    Public Sub GetLocalizedResource_ReadsTheStringTableAndGivesAnUnknownKeyBack()
        ' The expected text keeps its leading space exactly. An unknown key comes back unchanged.
        Assert.Equal(" Unread Alarm", GetLocalizedResource("frmMain_Unread_Alarm"))
        Assert.Equal("no_such_key", GetLocalizedResource("no_such_key"))
    End Sub

    <Fact>
    Public Sub CreateTableIfNecessary_RenamesAndAddsColumnsOfAnExistingTableAndRefusesAnUnknownOne()
        Dim sErr As String = ""
        ' The old table has only id and old_name. The rename map turns old_name into name, which
        ' keeps its place, and the other defined columns are appended in definition order.
        Assert.Equal(0, ExecuteNonQuery("CREATE TABLE settings (id INTEGER PRIMARY KEY, old_name VARCHAR(255))", sErr))
        Assert.True(CreateTableIfNecessary("settings", sErr, Nothing, Nothing, New Dictionary(Of String, String) From {{"old_name", "name"}}), sErr)
        Assert.Equal({"id", "name", "value", "created_at", "updated_at", "deleted_at"}, GetTableFieldsList("settings").ToArray())
        ' No definition is registered for unknown_table, so it is refused.
        Assert.False(CreateTableIfNecessary("unknown_table", sErr))
    End Sub

    <Fact>
    Public Sub ProgramSettings_NeedTheTableAndWriteAssignedValuesBack()
        Dim db As New cDb(g_sConn, cDb.GetDbConnNameType(DB_TYPES.SQLITE))
        ' Constructing the settings object fails while the settings table does not exist.
        Assert.ThrowsAny(Of Exception)(Function() New cProgramSettings(db))
        Dim sErr As String = ""
        CreateTableIfNecessary("settings", sErr)
        ExecuteNonQuery("INSERT INTO settings (name, value) VALUES ('NCZone', 'Area')", sErr)
        Dim settings As New cProgramSettings(db)
        Assert.Equal("Area", settings.NCZone)
        ' No row was inserted for NCPluralUser, so the value read is "Users".
        Assert.Equal("Users", settings.NCPluralUser)
        ' Assigning the property writes it to the database: a second, fresh instance reads back
        ' 341.
        settings.DBVersion = 341
        Assert.Equal(341, New cProgramSettings(db).DBVersion)
    End Sub

End Class
