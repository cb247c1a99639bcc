Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntryDatabaseTool.modDatabaseXPE
Imports XPressEntryServicesHost.modXpressEntry
Imports Xunit

Public Class DatabaseTests

    ''' <summary>A new SQLite database made by the tool's own code, in a temporary file.</summary>
    Friend Shared Sub NewDatabase()
        ' A fresh file name on each call keeps tests from seeing one another's tables.
        g_sConn = "Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), "xpe_" & Guid.NewGuid().ToString("N") & ".db3")
        g_iConnType = DB_TYPES.SQLITE
        ' The settings global is cleared first; the tests read g_Settings afterwards, so the
        ' creation step must load it again.
        g_Settings = Nothing
        Dim sErr As String = ""
        Assert.True(CreateDatabaseTables(sErr, Nothing, False), sErr)
    End Sub

    <Fact>
    Public Sub CreateDatabaseTables_MakesTablesAndDefaultsAtCurrentVersion()
        NewDatabase()
        Assert.NotEqual("", GetTableSchema("badge_activities"))
        ' A new database starts at the highest migration version.
        Assert.Equal(GetMaxDBVersion(), g_Settings.DBVersion)
        ' Creation seeds exactly one Default reader profile. It also seeds one admin login with
        ' role 1, joined to a user whose last name is Administrator.
        Assert.Equal(1L, CLng(ExecuteScalarQuery("SELECT COUNT(*) FROM reader_profiles WHERE name = 'Default'")))
        Assert.Equal(1L, CLng(ExecuteScalarQuery("SELECT COUNT(*) FROM logins JOIN users ON users.id = logins.user_id WHERE username = 'admin' AND role_id = 1 AND users.last_name = 'Administrator'")))
    End Sub

    ''' <summary>
    ''' An old database at version 100 is migrated up to the current version;
    ''' the users' ten custom-field columns that migration 227 turns into udfs, the roles'
    ''' columns that migration 214 copies into client_settings and the mustering_groups table
    ''' that migrations 278 and 280 move into muster_sites are added by hand.
    ''' </summary>
    <Fact>
    Public Sub CreateDatabaseTables_MigratesAnOlderDatabaseToTheCurrentVersion()
        NewDatabase()
        ' Lowering the stored version to 100 makes the next CreateDatabaseTables call run every
        ' migration above 100 on this database.
        g_Settings.DBVersion = 100
        For i = 1 To 10
            ExecuteNonQuery("ALTER TABLE users ADD user_field_data_" & i & " VARCHAR(255)")
        Next
        For Each sColumn In {"startup_page INTEGER", "activity_columns TEXT", "enabled_pages TEXT", "layout_locked BOOLEAN NOT NULL DEFAULT 0", "enabled_reports TEXT"}
            ExecuteNonQuery("ALTER TABLE roles ADD " & sColumn)
        Next
        ExecuteNonQuery("CREATE TABLE mustering_groups (id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255), admin_emails TEXT, zone_list TEXT, zone_end_id INTEGER, updated_at TICKS, deleted_at TICKS, created_at TICKS)")
        ' 'Plant' lists zones 1 and 2, and 'Yard' has an empty list. Both end in zone 3.
        ExecuteNonQuery("INSERT INTO mustering_groups (name, zone_list, zone_end_id) VALUES ('Plant', '(1, 2)', 3), ('Yard', '', 3)")
        Dim sErr As String = ""
        ' A 3-byte tiny picture gives the migration a size to fill in, checked as tiny_size = 3
        ' below.
        Assert.Equal(1, ExecuteNonQuery("INSERT INTO pictures (tiny) VALUES (@tiny)", New List(Of DbParameter) From {NewDbParameter("@tiny", Data.DbType.Binary, New Byte() {1, 2, 3})}, sErr))
        Assert.True(CreateDatabaseTables(sErr, Nothing, False), sErr)
        Assert.Equal(GetMaxDBVersion(), g_Settings.DBVersion)
        ' One udfs row is expected for each of the ten user_field_data columns.
        Assert.Equal(10L, CLng(ExecuteScalarQuery("SELECT COUNT(*) FROM udfs")))
        Assert.Equal(3L, CLng(ExecuteScalarQuery("SELECT tiny_size FROM pictures")))
        ' Each listed zone of a muster group is monitored once; an empty zone list adds none.
        Assert.Equal("1,2", CStr(ExecuteScalarQuery("SELECT group_concat(zone_id) FROM (SELECT zone_id FROM muster_sites_monitored_zones ORDER BY zone_id)")))
        ' Each of the two mustering groups becomes one muster site.
        Assert.Equal(2L, CLng(ExecuteScalarQuery("SELECT COUNT(*) FROM muster_sites")))
    End Sub

    ''' <summary>A step that opens its own connection and cannot open it fails with the error, as RunMigration reports it.</summary>
    <Fact>
    Public Sub Migration_WhoseConnectionCannotBeOpened_FailsWithItsError()
        NewDatabase()
        ' The file sits inside a randomly named folder that is never created, so opening a
        ' connection to it fails.
        g_sConn = "Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), "missing.db3")
        ' RunMigration is private and shared, so it is reached through reflection.
        Dim run = GetType(XPressEntryDatabaseTool.modDatabaseXPE).GetMethod("RunMigration", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        For Each iStep In {214, 230, 243, 278, 280, 282}
            ' The arguments are the step number, 0 and an empty error text. The error text is
            ' passed ByRef, and Invoke copies its new value back into args(2), which is read after
            ' the call.
            Dim args As Object() = {iStep, 0, ""}
            Assert.False(CBool(run.Invoke(Nothing, args)))
            Assert.NotEqual("", CStr(args(2)))
        Next
    End Sub

    Private Shared Sub AddLogin(sUser As String, sPassword As String, eMethod As eXPEEncryptionMethod)
        ' The salt depends on the method and user name, and the stored password is hashed with
        ' that salt under the same method.
        Dim sSalt = CreateSalt(eMethod, sUser)
        Dim sErr As String = ""
        Assert.True(InsertRecord(New List(Of String) From {"username", "first_name", "password", "salt", "encryption_method", "role_id"},
                                 New List(Of Object) From {sUser, "Pat", GetCryptedPassword(sSalt, sPassword, eMethod), sSalt, CInt(eMethod), 1},
                                 "logins", g_sConn, 0, Nothing, Nothing, sErr), sErr)
    End Sub

    <Fact>
    Public Sub GetXpressEntryLoginInfo_AcceptsRightPasswordsOfBothSchemesAndRefusesAWrongOne()
        NewDatabase()
        AddLogin("old", "secret1", eXPEEncryptionMethod.SHA1)
        AddLogin("new", "secret2", eXPEEncryptionMethod.bcrypt)
        ' Login 'old' was stored with role_id 1, and the returned role reports IsAdmin.
        Dim role = GetXpressEntryLoginInfo("old", "secret1")
        Assert.NotNull(role)
        Assert.True(role.IsAdmin)
        Assert.NotNull(GetXpressEntryLoginInfo("new", "secret2"))
        ' A password that belongs to another login is refused, as is an unknown user name. Both
        ' return Nothing.
        Assert.Null(GetXpressEntryLoginInfo("new", "secret1"))
        Assert.Null(GetXpressEntryLoginInfo("nobody", "secret1"))
    End Sub

End Class
