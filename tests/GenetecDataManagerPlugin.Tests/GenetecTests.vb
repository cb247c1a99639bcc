Imports System.Collections
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DataManagerBase
Imports DataManagerBase.modDataManagerEnums
Imports Genetec.Sdk
Imports Genetec.Sdk.Credentials
Imports Genetec.Sdk.Entities
Imports Genetec.Sdk.Entities.Coverages
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Models
Imports Ralvaria.Models.modXPEModelDataTypes
Imports Ralvaria.Utilities
Imports RioServer
Imports XPressEntryServicesHost
Imports Xunit

''' <summary>The Genetec plug-in, loaded by the services' data-manager host from its folder, on the Security Center and RIO stand-ins and a SQLite database.</summary>
Public Class GenetecTests
    Implements IDisposable

    ''' <summary>
    ''' Started in the constructor and disposed in Dispose. Tests read its Decisions, Logins and
    ''' Connected to see what the plug-in posted, and its account matches the rio_login and
    ''' rio_password the RIO tests hand in.
    ''' </summary>
    Private ReadOnly m_rio As New RioRestServer("rio", "riopw")
    ''' <summary>
    ''' Becomes the group "Staff". The constructor ties it to the office-hours schedule and to the
    ''' In side alone, so the full sync expects exactly one groups_readers row, for "Lobby : In".
    ''' </summary>
    Private ReadOnly m_rule As New AccessRule With {.Name = "Staff"}
    ''' <summary>
    ''' The only cardholder given the badge and the access rule, before it is added to Security
    ''' Center, so every sync finds both already attached.
    ''' </summary>
    Private ReadOnly m_pat As New Cardholder With {.FirstName = "Pat", .LastName = "Lee"}
    ''' <summary>
    ''' Has no credential or rule of its own, which lets the custom-format test give it a card and
    ''' the partial-sync test remove it without touching m_pat's rows.
    ''' </summary>
    Private ReadOnly m_kim As New Cardholder With {.FirstName = "Kim", .LastName = "Wu"}
    ''' <summary>
    ''' Facility code 12, card number 345: the full sync is expected to store 345 as badge_no, and
    ''' its RawData is what the RIO test scans.
    ''' </summary>
    Private ReadOnly m_badge As New Credential With {.Format = New WiegandStandardCredentialFormat(12, 345)}
    Private ReadOnly m_door As New Door With {.Name = "Lobby"}
    ''' <summary>
    ''' The West side is expected to end up as the door's entry reader and the East side as its exit
    ''' reader, each named "door : side", as in "Lobby : In".
    ''' </summary>
    Private ReadOnly m_in As New DoorSide With {.Name = "In", .AccessPointSide = AccessPointSide.West}
    Private ReadOnly m_out As New DoorSide With {.Name = "Out", .AccessPointSide = AccessPointSide.East}

    ''' <summary>
    ''' Each test gets its own database file under the temp folder, named by a fresh GUID, so no
    ''' rows carry over between tests.
    ''' </summary>
    Public Sub New()
        ' WAL and deferred transactions: the plug-in reads in its own transaction while the host saves.
        g_sConn = "Data Source=" & Path.Combine(Path.GetTempPath(), "xpe_" & Guid.NewGuid().ToString("N") & ".db3") & ";Journal Mode=Wal;Default IsolationLevel=ReadCommitted"
        ' The globals are set before the tables are made because CreateDatabaseTables is handed no
        ' connection of its own.
        g_iConnType = DB_TYPES.SQLITE
        ' Shared settings would otherwise carry over from an earlier test in the same process.
        modXpressEntry.g_Settings = Nothing
        Dim sErr = ""
        Assert.True(XPressEntryDatabaseTool.modDatabaseXPE.CreateDatabaseTables(sErr, Nothing, False), sErr)
        Dim host As New cXPEServiceHost(g_sConn, DB_TYPES.SQLITE)
        m_rio.Start()

        ' SecurityCenter is shared by all tests, so it is emptied first. The account added here is
        ' the one Settings logs on with, which is why Settings("wrong") is refused.
        SecurityCenter.Clear()
        SecurityCenter.AddAccount("xpe", "secret")
        SecurityCenter.Add(m_door)
        ' Each side names its door by Guid and is also listed in the door's DoorSides; m_in's Guid
        ' is later the access point of the rule and of every activity.
        m_in.Door = m_door.Guid
        m_out.Door = m_door.Guid
        m_door.DoorSides.Add(m_in)
        m_door.DoorSides.Add(m_out)
        ' The weekly coverage covers Monday 08:00 to 17:00 only, which the full sync is expected
        ' to turn into an interval with monday = 1 and tuesday = 0.
        Dim schedule As New Schedule With {.Name = "Office hours", .Coverage = New WeeklyCoverage()}
        CType(schedule.Coverage, WeeklyCoverage).MondayCoverage.CoverageItems.Add(New CoverageItem(New SdkTime(8, 0), New SdkTime(17, 0)))
        SecurityCenter.Add(schedule)
        ' This area becomes the zone "Building", which SetLobbyZones later makes the inner side of
        ' the Lobby door.
        SecurityCenter.Add(New Area With {.Name = "Building"})
        m_rule.ScheduleGuid = schedule.Guid
        m_rule.RelatedAccessPoints.Add(m_in.Guid)
        SecurityCenter.Add(m_rule)
        m_pat.Credentials.Add(m_badge)
        m_pat.AccessRules.Add(m_rule.Guid)
        SecurityCenter.Add(m_pat)
        SecurityCenter.Add(m_kim)
    End Sub

    ''' <summary>
    ''' Stops whatever Start launched before the RIO server it may post to is disposed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        modDataManagerHost.StopDataManagers()
        m_rio.Dispose()
    End Sub

    Private Function Settings() As Hashtable
        Return Settings("secret")
    End Function

    ''' <summary>
    ''' The extra arguments are key/value pairs applied after the defaults, so a later key wins.
    ''' Settings("secret", "get_activities", False) turns get_activities off, and an odd count
    ''' throws on extra(i + 1). page_size 2 makes any table with more than two entities span pages.
    ''' An Object() passed as a single argument becomes the ParamArray itself, which is how the RIO
    ''' test hands in its whole array.
    ''' </summary>
    Private Function Settings(sPassword As String, ParamArray extra As Object()) As Hashtable
        Dim ht As New Hashtable From {{"data_manager_type", CInt(DATAMANAGER_TYPE.GENETEC)}, {"dm_guid", Guid.NewGuid()}, {"enable_data_manager", True},
                                      {"server_ip", "securitycenter"}, {"login", "xpe"}, {"password", sPassword}, {"page_size", 2},
                                      {"rio_enabled", False}, {"get_activities", True}, {"enable_msmq", False}}
        For i = 0 To extra.Length - 1 Step 2
            ht(extra(i)) = extra(i + 1)
        Next
        Return ht
    End Function

    ''' <summary>Starts the host's data managers on these settings; the one started.</summary>
    Private Sub Start(ht As Hashtable)
        ' Replaces the whole list, so only this one data manager runs; g_Settings must already be
        ' set by then.
        modXpressEntry.g_Settings.DataManagerSettingsList = New List(Of Hashtable) From {ht}
        modDataManagerHost.StartDataManagers()
    End Sub

    ''' <summary>A plug-in made from its folder, saving what it raises as the host does.</summary>
    Private Function NewDataManager(ht As Hashtable) As cBaseDataManager
        ' Builds a new instance from the plug-in type found for GENETEC, separate from any data
        ' manager that Start launched, so the test drives it directly.
        Dim dm = CType(Activator.CreateInstance(modDataManagerHost.LoadDataManagerPlugins()(DATAMANAGER_TYPE.GENETEC)), cBaseDataManager)
        ' Without these handlers the records the instance raises would never reach the database,
        ' and the checks after UpdateSingleTable would see nothing.
        AddHandler dm.RecordsUpdated, Sub(s, sTable, lst) modDataManagerHost.SaveRecords(sTable, lst, False)
        AddHandler dm.RecordsRemoved, Sub(s, sTable, lst) modDataManagerHost.RemoveRecords(sTable, lst)
        dm.SetSettings(ht, New cDb(g_sConn, cDb.GetDbConnNameType(g_iConnType)))
        Return dm
    End Function

    ''' <summary>
    ''' Returns the first column of the first row. SQLite counts come back as Long, hence the CLng
    ''' and 2L comparisons.
    ''' </summary>
    Private Shared Function Scalar(sSQL As String) As Object
        Dim sErr = ""
        Return ExecuteScalarQuery(sSQL, "", Nothing, Nothing, sErr)
    End Function

    ''' <summary>
    ''' Builds a quoted SQL literal of the external_id the sync is expected to give an entity: the
    ''' prefix GENETEC_ followed by the entity's Guid.
    ''' </summary>
    Private Shared Function Ext(e As Entity) As String
        Return "'GENETEC_" & e.Guid.ToString() & "'"
    End Function

    <Fact>
    Public Sub LogOn_WrongPasswordIsRefused_RightOneConnects_GetStatusReportsEach()
        ' The started manager logs its failed logon to server_logs; a second instance with the
        ' right password then has to report connected.
        Start(Settings("wrong"))
        Assert.Contains("GENETEC not connected: FailureCode:InvalidCredential", CStr(Scalar("SELECT data FROM server_logs WHERE data LIKE 'GENETEC not connected%'")))
        Dim sErr = ""
        Dim dm = NewDataManager(Settings())
        Assert.True(dm.GetStatus(sErr), sErr)
        ' Late-bound through Object, so the call is resolved on the plug-in's own type at run
        ' time.
        CType(dm, Object).sdkLogOff()
    End Sub

    <Fact>
    Public Sub FullSync_LandsCardholdersCredentialsGroupsDoorsReadersZonesAndSchedules()
        Start(Settings())
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        ' Both cardholders, m_pat and m_kim, counted only while not marked deleted.
        Assert.Equal(2L, CLng(Scalar("SELECT COUNT(*) FROM users WHERE deleted_at IS NULL AND external_id LIKE 'GENETEC_%'")))
        Assert.Equal("345:Lee", Scalar("SELECT b.badge_no || ':' || u.last_name FROM badges b JOIN users u ON u.id = b.user_id WHERE b.external_id = " & Ext(m_badge)))
        Assert.Equal("Staff:Pat", Scalar("SELECT g.name || ':' || u.first_name FROM groups_users gu JOIN groups g ON g.id = gu.group_id JOIN users u ON u.id = gu.user_id WHERE gu.deleted_at IS NULL"))
        ' The entry reader comes from the West side and the exit reader from the East side.
        Assert.Equal("Lobby : In|Lobby : Out", Scalar("SELECT ri.name || '|' || ro.name FROM doors d JOIN readers ri ON ri.id = d.external_entry_reader_id JOIN readers ro ON ro.id = d.external_exit_reader_id WHERE d.external_id = " & Ext(m_door)))
        Assert.Equal("Building", Scalar("SELECT name FROM zones WHERE external_id LIKE 'GENETEC_%'"))
        Assert.Equal("Office hours:1:0", Scalar("SELECT t.name || ':' || i.monday || ':' || i.tuesday FROM timezone_intervals i JOIN timezones t ON t.id = i.timezone_id"))
        ' One access rule yields a group, the reader of its single access point and the timezone
        ' made from its schedule.
        Assert.Equal("Staff|Lobby : In|Office hours", Scalar("SELECT g.name || '|' || r.name || '|' || t.name FROM groups_readers gr JOIN groups g ON g.id = gr.group_id JOIN readers r ON r.id = gr.reader_id JOIN timezones t ON t.id = gr.timezone_id"))
    End Sub

    <Fact>
    Public Sub FullSync_DecodesACustomCardFormat_AndKeepsTheFormatsBitLengthInTheRawData()
        ' The raw data of a standard card with facility 12 and card 678 is wrapped again as an
        ' undecoded 26-bit format, so only the custom bit positions can recover the numbers.
        Dim sRaw = New WiegandStandardCredentialFormat(12, 678).RawData
        Dim card = SecurityCenter.Add(New Credential With {.Format = New WiegandUndecodedCredentialFormat(sRaw, 26)})
        ' Given to m_kim so that the badge has an owner.
        m_kim.Credentials.Add(card.Guid)
        ' Card number from bit 1 for 16 bits and facility code from bit 17 for 8 bits; the sync is
        ' expected to read 678 and 12 back out of the raw data.
        Start(Settings("secret", "custom_card_format", True, "card_num_start_bit", 1, "card_num_bit_length", 16, "fc_start_bit", 17, "fc_bit_length", 8))
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        ' The stored raw data is "0x1A", which is 26 (the format's bit count) in hex, followed by
        ' the raw data with its leading zeros trimmed.
        Assert.Equal("678|12|0x1A" & sRaw.TrimStart("0"c), Scalar("SELECT badge_no || '|' || facility_code || '|' || raw_badge_data FROM badges WHERE external_id = " & Ext(card)))
    End Sub

    <Fact>
    Public Sub FullSync_SavesACardholdersPictureWithItsUser_WhoThenPointsAtIt()
        ' A 4 by 4 bitmap is enough to produce a pictures row with a thumbnail; the join through
        ' picture_id checks that the user points back at that row.
        m_pat.Picture = New Drawing.Bitmap(4, 4)
        Start(Settings())
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        Assert.Equal("Pat|Pat", Scalar("SELECT u.first_name || '|' || o.first_name FROM pictures p JOIN users u ON u.id = p.user_id JOIN users o ON o.picture_id = p.id WHERE p.thumbnail IS NOT NULL"))
    End Sub

    <Fact>
    Public Sub FullSync_SavesTheCustomFieldsMappedToUDFs_IntoUsersUdfs()
        ' The value is set on the custom field itself; the mapping below names the UDF by the
        ' number in its label, and the sync is expected to store it as udf_id 3.
        SecurityCenter.SystemConfiguration.CustomFieldService.SetValue("Department", m_pat.Guid, "Sales")
        Start(Settings("secret", "customFields", New Hashtable From {{"Department", "Department (UDF3)"}}))
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        Assert.Equal("Pat|3|Sales", Scalar("SELECT u.first_name || '|' || uu.udf_id || '|' || uu.value FROM users_udfs uu JOIN users u ON u.id = uu.user_id"))
    End Sub

    <Fact>
    Public Sub PartialSync_TakesChangedGroupsAndDoors_SingleTableSync_TakesUsersAndRemovesTheGone()
        Start(Settings())
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        ' Four changes are made after the first sync: a renamed rule, a new door, a renamed
        ' cardholder and a removed cardholder.
        m_rule.Name = "Staff and guests"
        SecurityCenter.Add(New Door With {.Name = "Dock"})
        m_pat.LastName = "Lee-Smith"
        SecurityCenter.Remove(m_kim.Guid)

        ' The partial sync is expected to take the group and door changes but leave the
        ' cardholder's last name as it was.
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Partial)
        Assert.Equal("Staff and guests", Scalar("SELECT name FROM groups WHERE external_id = " & Ext(m_rule)))
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM doors WHERE name = 'Dock' AND deleted_at IS NULL")))
        Assert.Equal("Lee", Scalar("SELECT last_name FROM users WHERE external_id = " & Ext(m_pat)))

        ' A separate instance runs the single-table sync for users, which takes the new last name
        ' and marks the removed cardholder deleted.
        Dim dm = NewDataManager(Settings())
        Dim sErr = ""
        Assert.True(dm.GetStatus(sErr), sErr)
        Assert.True(dm.UpdateSingleTable(Nothing, LISTS.users, False, sErr), sErr)
        Assert.Equal("Lee-Smith", Scalar("SELECT last_name FROM users WHERE external_id = " & Ext(m_pat)))
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM users WHERE deleted_at IS NOT NULL AND external_id = " & Ext(m_kim))))
        ' A table this plug-in does not sync reports failure.
        Assert.False(dm.UpdateSingleTable(Nothing, LISTS.companies, False, sErr))
        CType(dm, Object).sdkLogOff()
    End Sub

    <Fact>
    Public Sub ActivitySync_TurnsTheDoorActivitiesOfTheLastHoursIntoActivities()
        Start(Settings())
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        ' One activity from 10 minutes ago and one from 3 * 24 * 60 = 4320 minutes ago; only the
        ' first is expected to land, so the window reaches back more than 10 minutes but less than
        ' three days.
        For Each iMinutesAgo In {10, 3 * 24 * 60}
            SecurityCenter.AddDoorActivity(New DoorActivity With {.Timestamp = DateTime.UtcNow.AddMinutes(-iMinutesAgo), .EventType = EventType.CardholderAccessGranted,
                                           .Door = m_door.Guid, .AccessPoint = m_in.Guid, .Credential = m_badge.Guid, .Cardholder = m_pat.Guid})
        Next
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Activity)
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM badge_activities")))
        Assert.Equal("345|Lobby : In|External Access Granted", Scalar("SELECT a.badge_no || '|' || r.name || '|' || a.notes FROM badge_activities a JOIN readers r ON r.id = a.reader_id JOIN users u ON u.id = a.user_id WHERE u.first_name = 'Pat'"))
        ' The sync keeps the point it reached in datamanager_table_states.
        Assert.NotNull(Scalar("SELECT value FROM datamanager_table_states WHERE name = 'last_activity_sync'"))
    End Sub

    <Fact>
    Public Sub AddActivity_PostsTheOfflineDecisionToRio_AndLogsOnAgainAfterA302()
        ' Only the separate instance gets these RIO settings; the manager Start launches has
        ' rio_enabled off.
        Dim ht = Settings("secret", "rio_enabled", True, "rio_server_ip", m_rio.Address, "rio_login", "rio", "rio_password", "riopw", "rio_accept_untrusted_cert", True)
        Start(Settings())
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        Dim dm As Object = NewDataManager(ht)
        Dim sErr = ""
        Assert.True(dm.GetStatus(sErr), sErr)
        ' Late-bound; the result's StatusCode has to be 200 before any activity can be posted.
        Assert.Equal(200, CInt(dm.SetupRIOSettingsFromDoors(New List(Of String) From {"Lobby"}).StatusCode))
        ' full_text mimics a scan request whose raw_badge_data is "0x1A", the 26-bit count in hex,
        ' followed by the badge's raw data.
        Dim act As New BadgeActivityData With {.timestamp = New DateTime(2026, 3, 1, 8, 30, 0), .entry_granted = True, .user_name = "Lee, Pat", .badge_no = "345",
            .door_id = CInt(Scalar("SELECT id FROM doors WHERE name = 'Lobby'")), .full_text = "scan?enter_exit=1&raw_badge_data=0x1A" & m_badge.Format.RawData}
        ' Posting the decision still returns ACTIVITY_NONE.
        Assert.Equal(ACTIVITY_RESULT.ACTIVITY_NONE, CType(dm.AddActivity(act, Nothing, sErr), ACTIVITY_RESULT))
        Dim d = Assert.Single(m_rio.Decisions)
        ' The interface is named after the door, the reader is R1, the bit count 26 comes from the
        ' "0x1A" prefix, and the timestamp carries four fractional digits.
        Assert.Equal("Lobby|R1|2026-03-01 08:30:00.0000|26|True", String.Join("|", d.Interface, d.Reader, d.Timestamp, d.BitCount, d.Granted))
        Assert.Equal(m_badge.Format.RawData.Substring(0, 8), d.CardCode)

        ' Ending the server's sessions makes the next post fail with a 302, so the expected count
        ' of logins rises by exactly one while the denied decision still arrives.
        m_rio.EndSessions()
        Dim iLogins = m_rio.Logins
        act.entry_granted = False
        Assert.Equal(ACTIVITY_RESULT.ACTIVITY_NONE, CType(dm.AddActivity(act, Nothing, sErr), ACTIVITY_RESULT))
        Assert.Equal(iLogins + 1, m_rio.Logins)
        Assert.False(m_rio.Decisions(1).Granted)
        dm.sdkLogOff()
    End Sub

    <Fact>
    Public Sub RioDoorThread_AsksTheServicesForHandheldsAndConnectedStreams_AndPostsTheDoorsOfNoConnectedStreamOffline()
        Start(Settings())
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        Dim iLobby = CInt(Scalar("SELECT id FROM doors WHERE name = 'Lobby'"))
        ' A handheld reader is put on the Lobby door so that the door thread has a handheld to ask
        ' about.
        ExecuteNonQuery("INSERT INTO readers (name, door_id) VALUES ('Handheld 1', " & iLobby & ")")
        Dim rio = {"rio_enabled", True, "rio_server_ip", m_rio.Address, "rio_login", "rio", "rio_password", "riopw", "rio_accept_untrusted_cert", True}
        Dim dm As Object = NewDataManager(Settings("secret", rio))
        Dim sErr = ""
        Assert.True(dm.GetStatus(sErr), sErr)
        ' Sets up RIO for Lobby through a separate instance, which then logs off before the
        ' watching manager starts.
        dm.SetupRIOSettingsFromDoors(New List(Of String) From {"Lobby"})
        dm.sdkLogOff()

        ' genetec_door_list holds the Lobby's database id as text.
        Start(Settings("secret", rio.Concat({"dm_watch_tables", True, "genetec_door_list", CStr(iLobby)}).ToArray()))
        Dim sw = Diagnostics.Stopwatch.StartNew()
        ' Polls every 200 ms for up to 15 seconds until the RIO server has heard about Lobby at
        ' all.
        While Not m_rio.Connected.ContainsKey("Lobby") AndAlso sw.Elapsed.TotalSeconds < 15
            Threading.Thread.Sleep(200)
        End While
        ' Lobby has no connected stream, so it is expected to be posted offline.
        Assert.False(m_rio.Connected("Lobby"))
        ' The services' API is handed in, not saved with the settings.
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Partial)
        Dim htSaved = modXpressEntry.g_Settings.DataManagerSettingsList.Single()
        ' The partial sync saves its last run into the same hashtable Start put in the list.
        Assert.True(htSaved.ContainsKey("data_manager_partial_sync_last_run"))
        Assert.False(htSaved.ContainsKey("xpe_api_instance"))
    End Sub

    <Fact>
    Public Sub CardholderAddedAndRemoved_GoThroughTheSoftwareEventQueue_IntoTheUsers_WithTheirCredentialsAndAccessRules()
        ' The credential exists before the manager starts, so the new cardholder can refer to it.
        Dim card = SecurityCenter.Add(New Credential With {.Format = New WiegandStandardCredentialFormat(12, 678)})
        Start(Settings("secret", "dm_watch_tables", True))
        Threading.Thread.Sleep(4000) ' the plug-in caches the entities, then listens to additions
        Dim ana As New Cardholder With {.FirstName = "Ana", .LastName = "Ruiz"}
        ana.Credentials.Add(card.Guid)
        ana.AccessRules.Add(m_rule.Guid)
        SecurityCenter.Add(ana)
        ' Adding the cardholder only queues a single unprocessed event; the users table changes on
        ' the next partial sync.
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM software_event_queue WHERE processed = 0")))
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Partial)
        Assert.Equal("Ruiz", Scalar("SELECT last_name FROM users WHERE deleted_at IS NULL AND external_id = " & Ext(ana)))
        Assert.Equal("Ruiz", Scalar("SELECT u.last_name FROM badges b JOIN users u ON u.id = b.user_id WHERE b.external_id = " & Ext(card)))
        Dim sAnasRules = "SELECT COUNT(*) FROM groups_users gu JOIN users u ON u.id = gu.user_id WHERE gu.deleted_at IS NULL AND u.external_id = " & Ext(ana)
        Assert.Equal(1L, CLng(Scalar(sAnasRules)))

        ana.AccessRules.Remove(m_rule.Guid)
        ' Invalidate is what tells the watcher that the cardholder changed after the rule was
        ' removed in place.
        SecurityCenter.Invalidate(ana)
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Partial)
        Assert.Equal(0L, CLng(Scalar(sAnasRules)))

        SecurityCenter.Remove(ana.Guid)
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Partial)
        Assert.NotNull(Scalar("SELECT deleted_at FROM users WHERE external_id = " & Ext(ana)))
        ' Every queued event, including the removal, has been processed by the end.
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM software_event_queue WHERE processed = 0")))
    End Sub

    ''' <summary>Pat granted at the Lobby's entry side at dt, then the partial sync that takes the event in.</summary>
    Private Sub GrantPatAtLobby(dt As DateTime)
        ' The source entity is the In side, so the grant counts as entering through the Lobby.
        Dim ev As New Genetec.Sdk.Events.Cardholder.CardholderAccessGrantedEvent With {.CardholderGuid = m_pat.Guid, .SourceEntity = m_in.Guid, .Timestamp = dt}
        ev.Credentials.Add(m_badge.Guid)
        SecurityCenter.RaiseEvent(ev)
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Partial)
    End Sub

    ''' <summary>The Lobby door leads from the local zone Street (outside) into the synced zone Building.</summary>
    Private Shared Sub SetLobbyZones()
        ExecuteNonQuery("INSERT INTO zones (name) VALUES ('Street')")
        ' zone_1 is the outside (Street) and zone_2 the inside (Building); entering through the In
        ' side is expected to end in zone_2.
        ExecuteNonQuery("UPDATE doors SET zone_1_id = (SELECT id FROM zones WHERE name = 'Street'), zone_2_id = (SELECT id FROM zones WHERE name = 'Building') WHERE name = 'Lobby'")
    End Sub

    ''' <summary>The zone user_occupancy puts Pat in.</summary>
    Private Shared Function PatsZone() As Object
        ' user_occupancy is keyed by the user's id.
        Return Scalar("SELECT z.name FROM user_occupancy o JOIN users u ON u.id = o.id JOIN zones z ON z.id = o.current_zone_id WHERE u.first_name = 'Pat'")
    End Function

    <Fact>
    Public Sub AccessGranted_GoesThroughTheSoftwareEventQueue_IntoTheActivities_AndMovesTheCardholderUnlessTheDoorHasNoZones()
        Start(Settings("secret", "dm_watch_tables", True))
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        SetLobbyZones()
        Dim dt = DateTime.UtcNow.AddMinutes(-1)
        GrantPatAtLobby(dt)
        Assert.Equal("345|Lobby : In|Lee, Pat|Building", Scalar("SELECT a.badge_no || '|' || r.name || '|' || a.user_name || '|' || z.name FROM badge_activities a JOIN readers r ON r.id = a.reader_id JOIN zones z ON z.id = a.zone_end_id"))
        Assert.Equal("Building", PatsZone())

        ' A door without zones: the activity is kept, flagged, and the cardholder stays where he is.
        ExecuteNonQuery("UPDATE doors SET zone_1_id = NULL, zone_2_id = NULL WHERE name = 'Lobby'")
        GrantPatAtLobby(dt.AddSeconds(30))
        ' Ordered by time, the first grant has ignore_occupancy_update 0 and the grant 30 seconds
        ' later, on the door without zones, has 1.
        Assert.Equal("0,1", Scalar("SELECT GROUP_CONCAT(ignore_occupancy_update) FROM (SELECT ignore_occupancy_update FROM badge_activities ORDER BY timestamp)"))
        Assert.Equal("Building", PatsZone())
    End Sub

    <Fact>
    Public Sub OccupancySync_PutsTheCardholderInTheEndZoneOfHisNewestDoorActivity_AndSkipsOlderOnesAndOneWithinASecondOfHisZoneTime()
        ' With get_activities off, the test checks occupancy from the ZoneOccupancy sync alone.
        Start(Settings("secret", "get_activities", False))
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.Full)
        SetLobbyZones()
        ' Records a granted door activity of m_pat at the given side and time.
        Dim pass = Sub(side As DoorSide, dt As DateTime) SecurityCenter.AddDoorActivity(New DoorActivity With {.Timestamp = dt, .EventType = EventType.CardholderAccessGranted,
                                           .Door = m_door.Guid, .AccessPoint = side.Guid, .Credential = m_badge.Guid, .Cardholder = m_pat.Guid})
        Dim dtIn = DateTime.UtcNow.AddMinutes(-10)
        ' An exit 20 minutes ago and an entry 10 minutes ago: the newest is the entry, so m_pat
        ' belongs in Building.
        pass(m_out, dtIn.AddMinutes(-10))
        pass(m_in, dtIn)
        ' Each sync reads the last hours again: the older exit moves him back on none of them.
        For i = 1 To 2
            modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.ZoneOccupancy)
            Assert.Equal("Building", PatsZone())
        Next
        ' An exit only 500 ms after the entry falls within a second of the zone time and is
        ' skipped; the single occupancy row stays put.
        pass(m_out, dtIn.AddMilliseconds(500))
        modDataManagerHost.DataManagerSync(Guid.Empty, SyncType.ZoneOccupancy)
        Assert.Equal("Building", PatsZone())
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM user_occupancy")))
    End Sub

    <Fact>
    Public Sub SettingsDialog_ShowsTheSettingsItWasHanded_AndSavesThemBack()
        ' page_size and the RIO address differ from the defaults so the dialog's fields can be
        ' checked against them.
        Dim dm = NewDataManager(Settings("secret", "page_size", 500, "rio_server_ip", "rio.example:4590"))
        Dim sShown = ""
        ' A WinForms timer ticks on the UI thread while the modal dialog pumps messages, so the
        ' handler can drive the form. It stops itself on the first tick that finds the form, so it
        ' acts exactly once.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim frm = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "frmGenetecDataSetup")
                If frm Is Nothing Then Return
                timer.Stop()
                Dim txt = CType(frm.Controls.Find("txtServer", True)(0), TextBox)
                sShown = txt.Text & "|" & frm.Controls.Find("txtRIOServer", True)(0).Text & "|" & CType(frm.Controls.Find("nudPageSize", True)(0), NumericUpDown).Value
                txt.Text = "sc2.example"
                CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub
        timer.Start()
        Assert.Equal(DialogResult.OK, dm.ShowSettingsForm())
        Assert.Equal("securitycenter|rio.example:4590|500", sShown)
        ' The settings are read from the private field on cBaseDataManager through reflection. The
        ' server is expected to be changed, and the login and page size kept.
        Dim ht = CType(GetType(cBaseDataManager).GetField("m_htSettings", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dm), Hashtable)
        Assert.Equal("sc2.example|xpe|500", String.Join("|", ht("server_ip"), ht("login"), ht("page_size")))
    End Sub

    <Fact>
    Public Sub SettingsDialog_OKWithoutLoadingTheUDFs_KeepsTheStoredCustomFieldMappings()
        Dim dm = NewDataManager(Settings("secret", "customFields", New Hashtable From {{"Department", "Department (UDF3)"}}))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim frm = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "frmGenetecDataSetup")
                If frm Is Nothing Then Return
                timer.Stop()
                CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub
        timer.Start()
        Assert.Equal(DialogResult.OK, dm.ShowSettingsForm())
        Dim ht = CType(GetType(cBaseDataManager).GetField("m_htSettings", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dm), Hashtable)
        ' Clicking OK without loading the UDF list still leaves the stored mapping for Department
        ' as it was.
        Assert.Equal("Department (UDF3)", CType(ht("customFields"), Hashtable)("Department"))
    End Sub

    <Fact>
    Public Sub SingleTableSync_AfterTheSessionEnded_FailsInsteadOfAskingForThePageForever()
        Dim dm = NewDataManager(Settings())
        Dim sErr = ""
        Assert.True(dm.GetStatus(sErr), sErr)
        CType(dm, Object).sdkLogOff()
        ' Runs on a task so that a sync that keeps asking for the next page shows up as a timeout
        ' rather than a hung test run.
        Dim sync = Threading.Tasks.Task.Run(Function() dm.UpdateSingleTable(Nothing, LISTS.groups, False, sErr))
        Assert.True(sync.Wait(TimeSpan.FromSeconds(20)), "the sync is still running")
        Assert.False(sync.Result)
    End Sub

End Class
