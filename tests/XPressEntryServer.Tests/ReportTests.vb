Imports System.Reflection
Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntryServer
Imports XPressEntryServicesHost.modXpressEntry
Imports Xunit

''' <summary>
''' Prints the current-occupancy report to PDF and reads its text back with PdfPig.
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' Inserts one row and returns its new id. A failure fails the test with InsertRecord's error
    ''' text.
    ''' </summary>
    Private Shared Function Insert(sTable As String, lstFields As List(Of String), lstValues As List(Of Object)) As Integer
        Dim sErr As String = "", iID As Integer = -1
        Assert.True(InsertRecord(lstFields, lstValues, sTable, g_sConn, 0, Nothing, Nothing, sErr, True, iID), sErr)
        Return iID
    End Function

    ''' <summary>The text of a PDF, one string a printed line, its words in their order.</summary>
    Private Shared Function PdfLines(sFile As String) As List(Of String)
        ' Words are grouped by their rounded bottom edge, so words on one printed line share a
        ' key. PDF y values grow upward, so lines run top to bottom by descending key, and words
        ' run left to right within a line.
        Using pdf = UglyToad.PdfPig.PdfDocument.Open(sFile)
            Return pdf.GetPages().SelectMany(Function(p) p.GetWords().GroupBy(Function(w) Math.Round(w.BoundingBox.Bottom)).OrderByDescending(Function(gr) gr.Key) _
                .Select(Function(gr) String.Join(" ", gr.OrderBy(Function(w) w.BoundingBox.Left).Select(Function(w) w.Text)))).ToList()
        End Using
    End Function

    <Fact>
    Public Sub PrintCurrentOccupancy_PdfListsEachZoneWithItsPeopleAndSinceWhenInLocalTime()
        TreeTests.NewDatabase()
        ' The report engine as the start-up makes it (frmMain_Load).
        g_xpr = New XPressReports.cXPressReports()
        InitializeXPressReportsForXPE(False)
        Dim iBuildingID As Integer = CInt(ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Building'"))
        ' A second zone, Lab, gives the report a second zone group.
        Dim iLabID As Integer = Insert("zones", New List(Of String) From {"name"}, New List(Of Object) From {"Lab"})
        ' Stored in UTC, as the program stores times; a deleted user is no longer counted.
        Dim dtSince As DateTime = DateTime.UtcNow.AddMinutes(-90)
        ' Each tuple holds the first and last name, the zone, and whether the user is deleted. Del
        ' Gone is deleted and must not appear in the report.
        For Each person In {({"Ann", "Kim"}, iBuildingID, False), ({"Pat", "Lee"}, iBuildingID, False), ({"Sam", "Roe"}, iLabID, False), ({"Del", "Gone"}, iBuildingID, True)}
            ' deleted_at is now for the deleted user and Nothing for the others. CObj gives both
            ' branches of If the type Object.
            Dim iUserID = Insert("users", New List(Of String) From {"first_name", "last_name", "deleted_at"}, New List(Of Object) From {person.Item1(0), person.Item1(1), If(person.Item3, CObj(DateTime.UtcNow), Nothing)})
            Insert("user_occupancy", New List(Of String) From {"id", "current_zone_id", "current_zone_timestamp"}, New List(Of Object) From {iUserID, person.Item2, dtSince})
        Next
        ' Taken one second back in local time, so the file written by this run can be picked out
        ' by its last write time.
        Dim dtStart As DateTime = DateTime.Now.AddSeconds(-1)

        ' On a machine five hours behind UTC.
        Environment.SetEnvironmentVariable("TZ", "EST5")
        ActivityTests.tzset()
        Try
            Using frm As New frmMain()
                ' The handler writes the PDF into the temp folder.
                GetType(frmMain).GetMethod("btnPrintCurrentOccupancy_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm, EventArgs.Empty})
            End Using
        Finally
            Environment.SetEnvironmentVariable("TZ", Nothing)
            ActivityTests.tzset()
        End Try

        ' Single fails if no matching file, or more than one, was written since dtStart.
        Dim sFile As String = IO.Directory.GetFiles(IO.Path.GetTempPath(), "Current Occupany *.pdf").Single(Function(f) IO.File.GetLastWriteTime(f) >= dtStart)
        Dim lstLines = PdfLines(sFile)
        Assert.Equal("Current Occupancy by Zone", lstLines(0))
        ' Report rows start after the header line that begins with "Zone Name".
        Dim lstRows = lstLines.SkipWhile(Function(l) Not l.StartsWith("Zone Name")).Skip(1).ToList()
        ' The expected time is the stored UTC time shown five hours earlier. For example, 14:30
        ' UTC prints as 09:30.
        Dim sSince As String = dtSince.AddHours(-5).ToString("yyyy-MM-dd HH:mm")
        ' Rows are ordered by zone, then by last name. Each row reads zone, "Last, First", and the
        ' since time.
        Assert.Equal({"Building Kim, Ann " & sSince, "Building Lee, Pat " & sSince, "Lab Roe, Sam " & sSince}, lstRows)
    End Sub

End Class
