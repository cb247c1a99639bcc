Imports System.Data.Common
Imports Ralvaria.Alerts
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports XPressEntryServicesHost
Imports XPressEntryServicesHost.modXpressEntry
Imports Xunit

Public Class ServicesHostTests
    Private ReadOnly m_host As cXPEServiceHost
    Private ReadOnly m_iUserID, m_iBadgeID, m_iReaderID, m_iDoorID, m_iOutsideID, m_iBuildingID As Integer

    Private Shared Function Params(ParamArray values As Object()) As List(Of DbParameter)
        ' Parameters are named @p0, @p1 and so on by position. Strings are typed String and
        ' everything else Int32, so dates are passed as ToString("s") strings; Params(iPrinter,
        ' m_iDoorID) gives @p0 and @p1 as Int32.
        Return values.Select(Function(v, i) NewDbParameter("@p" & i, If(TypeOf v Is String, DbType.String, DbType.Int32), v)).ToList()
    End Function

    Private Shared Function Scalar(sSQL As String, ParamArray values As Object()) As Object
        ' Returns the first column of the first row and throws when the query returns no rows.
        Return GetDataRowsBySQL(sSQL, Params(values))(0)(0)
    End Function

    Private Shared Function Insert(sTable As String, ParamArray fieldsAndValues As Object()) As Integer
        Dim lstFields As New List(Of String), lstValues As New List(Of Object)
        For i = 0 To fieldsAndValues.Length - 1 Step 2
            lstFields.Add(CStr(fieldsAndValues(i)))
            lstValues.Add(fieldsAndValues(i + 1))
        Next
        Dim sErr As String = "", iID As Integer = -1
        Assert.True(InsertRecord(lstFields, lstValues, sTable, g_sConn, 0, Nothing, Nothing, sErr, True, iID), sErr)
        Return iID
    End Function

    ''' <summary>A database made by the tool's code, with Pat Lee (badge 1001, group All Access) and an RFID reader at the Test Door.</summary>
    Public Sub New()
        ' Each test instance gets a new SQLite file named by a GUID.
        g_sConn = "Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), "xpe_" & Guid.NewGuid().ToString("N") & ".db3")
        g_iConnType = DB_TYPES.SQLITE
        g_Settings = Nothing
        Dim sErr As String = ""
        Assert.True(XPressEntryDatabaseTool.modDatabaseXPE.CreateDatabaseTables(sErr, Nothing, False), sErr)
        ' Outside, Building and the Test Door come with the tables the tool creates.
        m_iOutsideID = CInt(ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Outside'"))
        m_iBuildingID = CInt(ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Building'"))
        m_iDoorID = CInt(ExecuteScalarQuery("SELECT id FROM doors WHERE name = 'Test Door'"))
        m_iUserID = Insert("users", "first_name", "Pat", "last_name", "Lee")
        m_iBadgeID = Insert("badges", "user_id", m_iUserID, "badge_no", "1001")
        Insert("groups_users", "group_id", CInt(ExecuteScalarQuery("SELECT id FROM groups WHERE name = 'All Access'")), "user_id", m_iUserID)
        Dim iRFID = Insert("rfid_readers", "name", "Gate", "rfid_reader_type_id", CInt(Ralvaria.RFID.modRFIDHelpers.RFID_READER_TYPES.UHF_AWID), "ip_address", "127.0.0.1", "port", 5084, "enabled", True)
        ' The reader sits at the Test Door on antenna 1, and the entries saved below use this
        ' reader and door.
        m_iReaderID = Insert("readers", "name", "Gate antenna", "door_id", m_iDoorID, "rfid_reader_id", iRFID, "antenna_port", 1, "rfid_entry_mode", 1)
        ' The host is built but not started; tests that need reader drivers or its background work
        ' call Start and Stop themselves.
        m_host = New cXPEServiceHost(g_sConn, DB_TYPES.SQLITE)
    End Sub

    ''' <summary>
    ''' tzset makes the C runtime read the TZ variable again; it needs a platform where libc is
    ''' present.
    ''' </summary>
    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Sub tzset()
    End Sub

    Private Function SaveEntry(iFrom As Integer, iTo As Integer, dt As DateTime) As ActivityData
        Dim act As ActivityData = Nothing, sErr As String = ""
        ' User, badge, reader and door stay the same; only the zones and the time change. Failure
        ' fails the test with sErr, and act receives the saved activity.
        Assert.True(m_host.SaveEntryActivity(m_iUserID, "Pat Lee", m_iBadgeID, "1001", True, m_iReaderID, m_iDoorID, dt, iFrom, iTo, act, "", -1, 1, "", "", Nothing, Nothing, sErr, "", "", "", -1), sErr)
        Return act
    End Function

    <Fact>
    Public Sub SaveEntryActivity_PairsEntryWithExitAndMovesTheOccupant()
        ' Entering five minutes ago makes the user the one occupant of Building.
        Dim entry = SaveEntry(m_iOutsideID, m_iBuildingID, DateTime.UtcNow.AddMinutes(-5))
        Assert.Equal("Building", entry.zone_end_name)
        Assert.Equal(1, GetZoneOccupancy(m_iBuildingID))
        Dim [exit] = SaveEntry(m_iBuildingID, m_iOutsideID, DateTime.UtcNow)
        Assert.Equal(0, GetZoneOccupancy(m_iBuildingID))
        ' Saving the exit empties Building and writes the exit's id into the entry row's
        ' paired_activity_id.
        Assert.Equal(CLng([exit].id), CLng(Scalar("SELECT paired_activity_id FROM badge_activities WHERE id = @p0", entry.id)))
    End Sub

    ''' <summary>A check-in before any muster is open is the site's first; a started muster flags the site's muster readers and takes the next check-in.</summary>
    <Fact>
    Public Sub SaveMusterActivity_ChecksTheUserInToTheOpenMuster()
        Dim act As ActivityData = Nothing, sErr As String = ""
        Assert.True(m_host.SaveMusterActivity(m_iReaderID, m_iBadgeID, "1001", DateTime.UtcNow, m_iUserID, m_iDoorID, "Pat Lee", m_iOutsideID, m_iBuildingID, -1, act, "Safe", Nothing, Nothing, sErr), sErr)
        ' After the first check-in, with no muster open, IsFirstMusterActivityForSite for site 0
        ' answers True.
        Assert.True(IsFirstMusterActivityForSite(0, Nothing, Nothing))
        Dim iProfile = Insert("reader_profiles", "name", "Muster", "mustering_group_id", 5)
        Dim iMusterReader = Insert("readers", "name", "Assembly point", "profile_id", iProfile, "switch_to_muster", True)
        ' Only the reader whose profile has mustering group 5 and switch_to_muster set is expected
        ' to get muster_mode.
        Assert.True(FlagReadersMusterStart(5, Nothing, Nothing))
        Assert.True(CBool(Scalar("SELECT muster_mode FROM readers WHERE id = @p0", iMusterReader)))
        Dim iMuster = Insert("musters", "name", "Drill", "date_start", DateTime.UtcNow)
        Assert.True(m_host.SaveMusterActivity(m_iReaderID, m_iBadgeID, "1001", DateTime.UtcNow, m_iUserID, m_iDoorID, "Pat Lee", m_iOutsideID, m_iBuildingID, -1, act, "Safe", Nothing, Nothing, sErr), sErr)
        ' Once a muster row exists, the next check-in is tied to that muster's id.
        Assert.Equal(CLng(iMuster), CLng(Scalar("SELECT muster_id FROM muster_activities WHERE id = @p0", act.id)))
    End Sub

    <Fact>
    Public Sub SaveInvalidLoginActivity_KeepsTheRefusedLoginWithItsBadgeOnce()
        Dim sErr As String = ""
        ' The reader sends the same scan, with its own timestamp, twice.
        For i = 1 To 2
            ' Both calls succeed, yet the same badge, reader and timestamp keep a single row.
            Assert.True(SaveInvalidLoginActivity("1001", m_iUserID, m_iReaderID, m_iDoorID, "2024-05-01 10:00:00", Nothing, Nothing, sErr), sErr)
        Next
        Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM reader_activities WHERE user_id = @p0", m_iUserID)))
        ' The refused login is kept with success false and its badge number.
        Assert.False(CBool(Scalar("SELECT success FROM reader_activities WHERE user_id = @p0 AND badge_no = @p1", m_iUserID, "1001")))
    End Sub

    ''' <summary>A handheld's item movement with a fractional weight, saved where the decimal separator is a comma; the schema has no item table, so the test makes it.</summary>
    <Fact>
    Public Sub SaveItemActivity_KeepsAFractionalWeightUnderACommaDecimalSeparator()
        ExecuteNonQuery("CREATE TABLE item_activities (id INTEGER PRIMARY KEY AUTOINCREMENT, item_id INTEGER, zone_id INTEGER, user_id INTEGER, timestamp TEXT, quantity INTEGER, weight REAL, notes TEXT, operator_id INTEGER, item_activity_type_id INTEGER, created_at TEXT, updated_at TEXT)", Nothing, "")
        Dim ciOld = Threading.Thread.CurrentThread.CurrentCulture, sErr As String = ""
        ' German formatting writes 2.5 as 2,5. The culture is put back in Finally so the change
        ' cannot leak into other tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.True(SaveItemActivity(7, m_iBuildingID, m_iUserID, "2024-05-01 10:00:00", 3, 2.5, "", m_iUserID, 1, False, Nothing, Nothing, sErr), sErr)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = ciOld
        End Try
        ' Reading back 2.5 shows the weight was stored as a number and not as a text cut at the
        ' comma.
        Assert.Equal(2.5, CDbl(Scalar("SELECT weight FROM item_activities WHERE item_id = @p0", 7)))
    End Sub

    <Fact>
    Public Sub CsvFeeds_ListZonesOccupantsAndReaderProfiles()
        SaveEntry(m_iOutsideID, m_iBuildingID, DateTime.UtcNow)
        Dim iZones As Integer = 0
        Dim sZones = BuildZoneCSVStringFromDT(iZones)
        ' iZones receives the row count: the two zones the tool creates, Outside and Building.
        Assert.Equal(2, iZones)
        ' The row for Building ends its fixed columns with an occupancy of 1, from the entry saved
        ' above.
        Assert.Contains(m_iBuildingID & ",Building,False,False,True,1,", sZones)
        Assert.Contains("Pat Lee", BuildOccupantsCSVString(CStr(m_iBuildingID)))
        Dim iProfiles As Integer = 0, sErr As String = ""
        Assert.Contains("Default", BuildReaderProfilesCSV("", iProfiles, m_iReaderID, Nothing, Nothing, sErr).ToString())
        ' An unknown reader gives Nothing and the error text below, not an empty CSV.
        Assert.Null(BuildReaderProfilesCSV("", iProfiles, 9999, Nothing, Nothing, sErr))
        Assert.Equal("Can not find reader id: 9999", sErr)
    End Sub

    ''' <summary>A profile whose messages and name hold commas and line breaks stays one row with a field for every column.</summary>
    <Fact>
    Public Sub ReaderProfilesCSV_KeepsEveryColumnOfAProfileWhoseTextHoldsCommas()
        ' The name and messages hold commas and a CRLF, which would break the rows and columns if
        ' they were written unchanged.
        Insert("reader_profiles", "name", "Lobby, North", "updated_at", DateTime.UtcNow.ToString("s"), "event_error_message", "Closed, see the desk", "status_access_denied", "Denied." & vbCrLf & "Call security", "check_date_message", "Renew, please")
        Dim iProfiles As Integer = 0, sErr As String = ""
        ' Splitting on CRLF and dropping empty lines means a line break left inside a field would
        ' show up as an extra line.
        Dim sLines = BuildReaderProfilesCSV("", iProfiles, m_iReaderID, Nothing, Nothing, sErr).ToString().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        ' One header line plus one line per profile counted in iProfiles.
        Assert.Equal(iProfiles + 1, sLines.Length)
        Dim sHeader = sLines(0).Split(","c).ToList()
        Dim sRow = sLines.Single(Function(l) l.Contains("Lobby")).Split(","c)
        Assert.Equal(sHeader.Count, sRow.Length)
        ' Commas inside a field become semicolons, so "Closed, see the desk" reads "Closed; see
        ' the desk".
        Assert.Equal("Closed; see the desk", sRow(sHeader.IndexOf("event_error_message")))
        ' The CRLF inside the text becomes a single space.
        Assert.Equal("Denied. Call security", sRow(sHeader.IndexOf("status_access_denied")))
    End Sub

    ''' <summary>The occupancy view's search, in the query the server window runs it in.</summary>
    <Fact>
    Public Sub Occupants_AreFoundByFullNameAndNotListedOnceTheirOccupancyIsDeleted()
        SaveEntry(m_iOutsideID, m_iBuildingID, DateTime.UtcNow)
        Dim sSQL = "SELECT users.id FROM users INNER JOIN user_occupancy ON user_occupancy.id = users.id LEFT JOIN zones ON user_occupancy.current_zone_id = zones.id " &
                   "LEFT JOIN companies ON companies.id = users.company_id WHERE "
        ' The search text matches the first and last name together.
        Assert.Equal(1, GetDataRowsBySQL(sSQL & GetFilteredActWhereStatement(Nothing, "Pat Lee")).Count)
        ' deleted_at marks the occupancy row deleted without removing it.
        ExecuteNonQuery("UPDATE user_occupancy SET deleted_at = @p0 WHERE id = @p1", Params(DateTime.UtcNow.ToString("s"), m_iUserID), "")
        ' Once marked deleted, the row is neither found by the zone filter nor listed in the
        ' zone's occupant CSV.
        Assert.Equal(0, GetDataRowsBySQL(sSQL & GetFilteredActWhereStatement(New List(Of Integer) From {m_iBuildingID}, "")).Count)
        Assert.DoesNotContain("Pat Lee", BuildOccupantsCSVString(CStr(m_iBuildingID)))
    End Sub

    <Fact>
    Public Sub GetReaderSetting_TakesTheDefaultProfileOnceTheReadersProfileIsGone()
        Dim iProfile = Insert("reader_profiles", "name", "Night shift", "inactivity_time", 5)
        Dim iReader = Insert("readers", "name", "Desk", "profile_id", iProfile)
        ' The reader still holds the id of the deleted profile, so its setting has to come from
        ' the Default profile, now 20.
        ExecuteNonQuery("DELETE FROM reader_profiles WHERE id = @p0", Params(iProfile), "")
        ExecuteNonQuery("UPDATE reader_profiles SET inactivity_time = 20 WHERE name = 'Default'", Nothing, "")
        Assert.Equal(20L, CLng(GetReaderSetting(iReader, "inactivity_time")))
    End Sub

    <Fact>
    Public Sub CreateName_TitleCasesANameWithDoubleAndTrailingSpaces()
        ' The double space and the trailing space are dropped and each word is title cased:
        ' "muster  site LIST " gives "Muster Site List".
        Assert.Equal("Muster Site List", CreateName("muster  site LIST "))
    End Sub

    ''' <summary>A visitor badge whose profile has no layout: its printer job stops at once, and the printers list keeps the job that the next print makes in its place.</summary>
    <Fact>
    Public Sub VisitorBadgePrinting_KeepsTheJobThatReplacesAStoppedOne()
        Dim iPrinter = Insert("badge_printers", "name", "Desk", "serialized_printerinfo", "<PageSettings />")
        ' The Test Door prints badges on this printer, whose page settings hold no layout.
        ExecuteNonQuery("UPDATE doors SET printer_id = @p0 WHERE id = @p1", Params(iPrinter, m_iDoorID), "")
        Const NON_PUBLIC = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance
        ' The list of printer jobs is private, so it is read by reflection to see which jobs
        ' remain.
        Dim lstPrinters = CType(GetType(modXpressEntry).GetField("lstBadgePrinters", NON_PUBLIC).GetValue(Nothing), IEnumerable)
        DispatchVisitorBadgePrinting(m_iBadgeID, m_iDoorID, Nothing, Nothing)
        Threading.Thread.Sleep(1000)
        ' The second dispatch comes a second after the first, whose job has stopped by then.
        DispatchVisitorBadgePrinting(m_iBadgeID, m_iDoorID, Nothing, Nothing)
        Dim job = lstPrinters.Cast(Of Object)().Single()
        ' Exactly one job is left, and its bExit flag is False, so it is the new job and not the
        ' stopped one.
        Assert.False(CBool(job.GetType().GetField("bExit", NON_PUBLIC).GetValue(job)))
    End Sub

    <Fact>
    Public Sub StoreImageInDB_KeepsThePictureAndItsThumbnails()
        Dim by As Byte()
        ' A blank 400 by 300 PNG serves as the picture.
        Using bmp As New Drawing.Bitmap(400, 300), ms As New IO.MemoryStream()
            bmp.Save(ms, Drawing.Imaging.ImageFormat.Png)
            by = ms.ToArray()
        End Using
        Dim iPictureID As Integer = -1, sErr As String = ""
        Assert.True(StoreImageInDB(by, m_iUserID, iPictureID, False, sErr), sErr)
        Dim row = GetDataRowsBySQL("SELECT picture, thumbnail, tiny FROM pictures WHERE id = (SELECT picture_id FROM users WHERE id = @p0)", Params(m_iUserID))(0)
        ' The picture is stored byte for byte as given, next to its thumbnails.
        Assert.Equal(by, CType(row("picture"), Byte()))
        Using ms As New IO.MemoryStream(CType(row("tiny"), Byte())), img = Drawing.Image.FromStream(ms)
            ' The tiny thumbnail is scaled to a width of 50.
            Assert.Equal(50, img.Width)
        End Using
    End Sub

    <Fact>
    Public Sub ProcessAlert_MailsTheRfidAlertToItsAdminAndAcknowledgesIt()
        ' netDumbster receives mail on a random loopback port, and the two settings rows point the
        ' mail code at it.
        Using smtp = netDumbster.smtp.Configuration.Configure().WithAddress(Net.IPAddress.Loopback).WithRandomPort().Build()
            Insert("settings", "name", "smtp_server", "value", "127.0.0.1")
            Insert("settings", "name", "smtp_port", "value", CStr(smtp.Configuration.Port))
            ' The only login with alerts_on_rfid set, so it should be the one recipient.
            Insert("logins", "username", "guard", "email", "guard@example.com", "alerts_on_rfid", True, "role_id", 1)
            g_Settings.AlertTypeOnRFIDError = modAlerts.ALERT_NOTIFICATIONS.atEmailOnly
            Assert.True(AddNewAlert("RFID Error", "Reader offline", "Gate", modAlerts.ALERT_SOURCE_TYPES.RFID))
            Dim alert As New AlertData(GetDataRowsBySQL("SELECT * FROM alerts")(0))
            ProcessAlert(New List(Of AlertData) From {alert}, 1)
            Dim mail = smtp.ReceivedEmail.Single()
            Assert.Equal("guard@example.com", mail.ToAddresses.Single().Address)
            Assert.Equal("RFID Error", mail.Subject)
            Assert.Contains("Reader offline", mail.MessageParts(0).BodyData)
            ' After mailing, the alert's acknowledged_flags is 1.
            Assert.Equal(1L, CLng(Scalar("SELECT acknowledged_flags FROM alerts WHERE id = @p0", alert.id)))
        End Using
    End Sub

    <Fact>
    Public Sub FinishedMuster_ReportIsMailedToTheSiteAdminsAndASiteWithoutAddressesGetsNone()
        Using smtp = netDumbster.smtp.Configuration.Configure().WithAddress(Net.IPAddress.Loopback).WithRandomPort().Build()
            Insert("settings", "name", "smtp_server", "value", "127.0.0.1")
            Insert("settings", "name", "smtp_port", "value", CStr(smtp.Configuration.Port))
            ' The host runs for the muster part and is stopped before the mail is read.
            m_host.Start()
            Dim iUnmailedSite = Insert("muster_sites", "name", "Yard")
            ' The first site has no admin_emails and the second has two addresses, so only the
            ' second site's muster should send a mail.
            Dim iSite = Insert("muster_sites", "name", "Plant", "admin_emails", "safety@example.com,chief@example.com")
            Dim iOtherUser = Insert("users", "first_name", "Sam", "last_name", "Roe")
            Dim dtCheckIn As DateTime = DateTime.UtcNow
            ' On a machine five hours behind UTC.
            Environment.SetEnvironmentVariable("TZ", "EST5")
            ' TZ alone does not change the C runtime's zone until tzset reads it again.
            tzset()
            Try
                ' Each tuple gives a site, the user who checks in there and the name shown for
                ' them.
                For Each muster In {(iUnmailedSite, iOtherUser, "Sam Roe"), (iSite, m_iUserID, "Pat Lee")}
                    Dim iMuster = Insert("musters", "name", "Drill", "muster_site_id", muster.Item1, "date_start", DateTime.UtcNow)
                    Dim act As ActivityData = Nothing, sErr As String = ""
                    Assert.True(m_host.SaveMusterActivity(m_iReaderID, -1, "", dtCheckIn, muster.Item2, m_iDoorID, muster.Item3, m_iOutsideID, m_iBuildingID, -1, act, "Safe", Nothing, Nothing, sErr), sErr)
                    ' Giving the muster a date_end finishes it before the report is mailed.
                    ExecuteNonQuery("UPDATE musters SET date_end = @p0 WHERE id = @p1", Params(DateTime.UtcNow.ToString("s"), iMuster), sErr)
                    EmailFinishedMuster(iMuster, muster.Item1)
                Next
            Finally
                ' TZ is cleared and read again even when the loop fails, so later tests run in the
                ' machine's own zone.
                Environment.SetEnvironmentVariable("TZ", Nothing)
                tzset()
            End Try
            m_host.Stop()

            ' The raw data of the single mail received is parsed as a MIME message.
            Dim mail = MimeKit.MimeMessage.Load(New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(smtp.ReceivedEmail.Single().Data)))
            ' Both addresses of the site are recipients, in the order they are saved.
            Assert.Equal({"safety@example.com", "chief@example.com"}, mail.To.Mailboxes.Select(Function(m) m.Address))
            Dim pdf = CType(mail.Attachments.Single(), MimeKit.MimePart)
            Assert.EndsWith(".pdf", pdf.FileName)
            Using ms As New IO.MemoryStream()
                pdf.Content.DecodeTo(ms)
                Using doc = UglyToad.PdfPig.PdfDocument.Open(ms.ToArray())
                    Dim sText As String = String.Join(" ", doc.GetPages().SelectMany(Function(p) p.GetWords()).Select(Function(w) w.Text))
                    ' The check-in time is printed in local time to the minute, so with TZ at EST5
                    ' a 15:30 UTC check-in shows as 10:30, at the end of the text.
                    Assert.EndsWith("Pat Lee Building Safe " & dtCheckIn.AddHours(-5).ToString("yyyy-MM-dd HH:mm"), sText)
                    ' The user of the site without addresses is not in the mailed report.
                    Assert.DoesNotContain("Roe", sText)
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RfidScan_BecomesAnEntryActivityAndAnUnknownTagIsDenied()
        ' Referencing the driver type makes sure its assembly is loaded before Start looks for
        ' reader drivers.
        Dim driverType = GetType(RFIDReaderDrivers.UHF_AWID)
        m_host.Start()
        Dim reader = CType(m_host.RFID.GetRFIDReaderList().Values.Single(), RFIDReaderDrivers.UHF_AWID)
        reader.ScanTags("1001")
        ' A scan of the seeded badge is granted and ends in Building.
        Assert.True(CBool(Scalar("SELECT entry_granted FROM badge_activities WHERE badge_id = @p0 AND zone_end_id = @p1", m_iBadgeID, m_iBuildingID)))
        ' The same tag again, with the user already in the building, only moves the last-seen time.
        Dim oLastSeen = Scalar("SELECT last_seen_timestamp FROM user_occupancy WHERE id = @p0", m_iUserID)
        reader.ScanTags("1001")
        ' The second scan must change last_seen_timestamp.
        Assert.NotEqual(oLastSeen, Scalar("SELECT last_seen_timestamp FROM user_occupancy WHERE id = @p0", m_iUserID))
        reader.ScanTags("9999")
        ' An unknown tag is saved as a denied activity with User Not Found in its notes.
        Assert.Equal("User Not Found", ExecuteScalarQuery("SELECT notes FROM badge_activities WHERE badge_no = '9999' AND entry_granted = 0"))
        m_host.Stop()
    End Sub

End Class
