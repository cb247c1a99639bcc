Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntryServer
Imports XPressEntryServicesHost.modXpressEntry
Imports Xunit

Public Class StartupTests

    <Fact>
    Public Sub FirstStart_CreatesTheDatabaseSavesItsLocationAndKeepsItAtTheCurrentVersion()
        g_sGlobalINIFolder = IO.Path.Combine(IO.Path.GetTempPath(), "xpe_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        Dim sErr As String = ""
        Assert.False(TryLoadDatabaseLocationFromGlobalINI(sErr))

        Assert.True(LaunchDatabaseTool(True, True, True))
        g_sConn = ""
        Assert.True(TryLoadDatabaseLocationFromGlobalINI(sErr), sErr)
        Assert.True(IO.File.Exists(g_sGlobalINIFolder & "xpress_entry_sample.db3"))
        Assert.Contains("xpress_entry_sample.db3", g_sConn)
        Assert.True(TryDBConnection(g_sConn, sErr, g_iConnType), sErr)
        Dim iCurrentVersion As Integer = g_Settings.DBVersion
        Assert.True(iCurrentVersion > 333)

        ' A database behind the current version, as start-up finds it, is migrated at its saved location.
        g_Settings.DBVersion = 333
        Assert.True(LaunchDatabaseTool(True, True, True))
        Assert.Contains("xpress_entry_sample.db3", g_sConn)
        Assert.Equal(iCurrentVersion, g_Settings.DBVersion)
    End Sub

    <Fact>
    Public Sub ServicesOutOfReach_StartUpReportsTheErrorAndServiceCallsFail()
        ' remoteserver=: the window only connects, and no services run there.
        ServicesTests.SetSynchronizer(2)
        Dim sMessage As String = ""
        Assert.Equal(APIServicesState.SomeError, StartupOrConnectToXPEServices(sMessage))
        Assert.NotEqual("", sMessage)
        Assert.Null(g_cXPEAPIServiceClient)
        ' The failed call leaves no transaction that the database connections of the start-up would join.
        Assert.Null(System.Transactions.Transaction.Current)

        Dim sError As String = ""
        Assert.False(XPE_ExitUser(1, 1, "", sError))
        Assert.NotEqual("", sError)
    End Sub

End Class
