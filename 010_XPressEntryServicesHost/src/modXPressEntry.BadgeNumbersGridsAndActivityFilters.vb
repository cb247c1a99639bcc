' Produces badge numbers, zone occupancy counts, paged query results, user thumbnails,
' activity-grid rows and SQL filter fragments over an access-control database. The database
' functions take a connection and transaction from the caller. GetRowFromID and
' FillImageListFromDB open and dispose their own connection only when given none. SQL dialect is
' chosen from g_iConnType, or from the connection's runtime type in GetPaginatedDataSet, so the
' same call produces SQL Server, MySQL or SQLite text. Badge generation reads its range from
' g_Settings, which must be loaded first. The filter builders return bare condition text that only
' works inside queries that join the tables and aliases it names.
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports Ralvaria.Alerts
Imports Ralvaria.Utilities
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Models
Imports Ralvaria.RFID
Imports Ralvaria.Controls
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.IO
Imports System.Drawing.Imaging
Imports System.IO.Compression
Imports System.Reflection
Imports Newtonsoft.Json
Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices
Imports Ralvaria.Encryption
Imports Ralvaria.Forms
Imports System.Data.Common
Imports System.Net.Security
Imports System.Globalization
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports Twilio.TwiML
Imports Certes
Imports Certes.Pkcs
Imports Certes.Acme
Imports Certes.Jws
Imports Certes.Acme.Resource
Imports System.Security.Cryptography.Pkcs
Imports System.Web
Imports MailBee.SecurityObjects
Imports System.Data.SqlTypes
Imports System.Transactions
Imports System.Timers
Imports XPressEntry
Imports Ralvaria.ScheduleTimer
Imports System.Security.Principal
Imports XPressEntryServicesHost.cMSAzureManager
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports BCrypt.Net
Imports XPressBadge.Controls
Imports System.Runtime.CompilerServices.RuntimeHelpers

''' <summary>
''' Module-level helpers share the g_Settings instance and the connection globals from modDatabase,
''' so every caller sees the same range, display format and database type.
''' </summary>
Public Module modXpressEntry

    ''' <summary>
    ''' Supplies AutoGenerateMin/AutoGenerateMax for badge generation and TimestampDisplayFormat for
    ''' grid rows. It is read, never assigned, in this module.
    ''' </summary>
    Public g_Settings As cProgramSettings


    '---------------------------------------------------------------------
    Public Function AutoGenerateBadgeDecimal(conn As DbConnection, trans As DbTransaction) As String
        '---------------------------------------------------------------------

        Dim sNextBadge As String = ""
        ' Holds the candidate number; -1 means no unused value has been drawn yet, which keeps the
        ' loop below running.
        Dim itempBadgeInt As Integer = 0
        Dim sErrMsg As String = ""
        Dim sSQL As String

        ' Collects every active badge number already inside the configured range, so drawn
        ' candidates can be rejected.
        Dim lstBadgeNums As New List(Of Integer)

        'Query the db for badge_no values within the defined range
        sSQL = "SELECT * FROM (SELECT CAST(badge_no AS INTEGER) as badge_no FROM badges WHERE badge_no Is NOT NULL And deleted_at Is NULL) a WHERE badge_no BETWEEN " & g_Settings.AutoGenerateMin & " AND " & g_Settings.AutoGenerateMax
        ' The inner select casts badge_no to an integer before the BETWEEN, so the range test is
        ' numeric rather than a text comparison.
        Dim dt As DataTable = GetDataTableBySQL(sSQL, conn, trans, sErrMsg)

        'If we got back some records, traverse them and add to the list of badge nos.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

            For Each dr As DataRow In dt.Rows
                Dim iBadgeNo As Integer = -1
                ' Rows whose value does not parse keep -1 and are skipped; negative badge numbers
                ' are skipped for the same reason.
                Integer.TryParse(NullToString(dr("badge_no"), ""), iBadgeNo)
                If iBadgeNo > -1 Then
                    lstBadgeNums.Add(iBadgeNo)
                End If

            Next
        End If


        'Now, randomly try to generate a number within the range until we get one unused by an active badge.
        itempBadgeInt = -1
        ' A new Random is created per call, seeded from the clock.
        Dim iRandNo As New Random

        'If every number that can be drawn is already in use, no badge number can be generated.
        Dim iTop As Integer = Math.Max(g_Settings.AutoGenerateMax, g_Settings.AutoGenerateMin + 1)
        Dim hsDrawable As New HashSet(Of Integer)
        For Each iNo As Integer In lstBadgeNums
            ' Only numbers that Next can return are counted. Example: Min=1000, Max=1005 gives
            ' iTop=1005, so the five values 1000..1004 are drawable; a used 1005 is ignored.
            If iNo >= g_Settings.AutoGenerateMin AndAlso iNo < iTop Then hsDrawable.Add(iNo)
        Next
        ' When all drawable values are taken, the function returns the empty string. Otherwise the
        ' random loop below is guaranteed to find a free value eventually.
        If hsDrawable.Count >= iTop - g_Settings.AutoGenerateMin Then
            Return sNextBadge
        End If

        While itempBadgeInt < 0
            ' Each try is independent, so the expected number of tries grows as the range fills
            ' up.
            itempBadgeInt = iRandNo.Next(g_Settings.AutoGenerateMin, g_Settings.AutoGenerateMax)

            'If we find an unused number, return it as the next badge number.
            If Not lstBadgeNums.Contains(itempBadgeInt) Then
                ' The integer is converted implicitly to its decimal string form.
                sNextBadge = itempBadgeInt
            Else
                itempBadgeInt = -1
            End If

        End While

        Return sNextBadge

    End Function


    '---------------------------------------------------------------------
    Public Function GetNextAutoIncrementBadgeNo(conn As DbConnection, trans As DbTransaction) As String
        '---------------------------------------------------------------------

        Dim sNextBadge As String = ""
        ' Holds at most one row: the active badge with the highest numeric value.
        Dim drs As DataRowCollection = Nothing

        'Determine the last badge number that has a number in it.
        If g_iConnType = modDatabase.DB_TYPES.SQLServer Then
            'Special case for SQL Server where Badge numbers fields are defined as text but actually contain a sortable numeric sequence.
            drs = modDatabase.GetDataRowsBySQL("SELECT TOP 1 badge_no from badges where (ISNUMERIC(badge_no) = 1) AND badge_no Is Not NULL And deleted_at Is null order by CAST(badge_no AS INTEGER) DESC", conn, trans, "", -1)
        Else
            'Non SQL Server: SQLite...etc
            drs = modDatabase.GetDataRowsBySQL("SELECT badge_no from badges where badge_no Is Not NULL And deleted_at Is null order by CAST(badge_no AS INTEGER) DESC LIMIT 1", conn, trans, "", -1)

        End If

        'If something went wrong with the above query, execute a straight up sort.
        If drs Is Nothing Then
            ' Used only when the dialect-specific query returned Nothing. It sorts badge_no as
            ' text, so "9" outranks "10" here.
            drs = modDatabase.GetDataRowsBySQL("SELECT badge_no from badges where deleted_at Is null order by badge_no DESC LIMIT 1", conn, trans, "", -1)
        End If

        ' With no active badges the result stays the empty string.
        If drs IsNot Nothing AndAlso drs.Count > 0 Then

            ' Captures the first run of digits together with the non-digit text around it.
            ' Anything after a second run of digits is not part of the match and is dropped from
            ' the result. Example: "A12B3" matches "A12B".
            Dim sPattern As String = "^(?:\D*)(\d+)(?:\D*)"
            ' Regex.Match anchors at the start of the string, so Groups(1).Index is also the
            ' offset inside oMatch.Value used by the Substring calls below.
            Dim oMatch As Match = Regex.Match(drs(0)("badge_no"), sPattern)
            Dim firstbadge As String
            Dim secondbadge As String
            Dim intpart As Double
            Dim intlength As Integer

            ' A failed match has length zero, which happens when the highest badge contains no
            ' digits at all.
            If oMatch.Length = 0 Then
                MsgBox(GetLocalizedResource("modXpressEntry_1927_Error_One_of_your_badge_numbers_cant_be_matched_for_next_badge_number__Please_contact_supportralvariacom"))
                Return ""
            End If

            ' Prefix is everything before the digit run, e.g. "AB" from "AB0099X".
            firstbadge = oMatch.Value.Substring(0, oMatch.Groups(1).Index)
            ' Suffix is the matched text after the digit run, e.g. "X" from "AB0099X".
            secondbadge = oMatch.Value.Substring(oMatch.Groups(1).Length + oMatch.Groups(1).Index, oMatch.Value.Length - oMatch.Groups(1).Length - oMatch.Groups(1).Index)
            ' The digit string is converted implicitly to Double, so leading zeros are lost here
            ' and restored by the padding below.
            intpart = oMatch.Groups(1).Value
            intlength = oMatch.Groups(1).Length

            ' Example: "AB0099X" gives 99 + 1 = 100, "100" is padded back to four digits as
            ' "0100", and the result is "AB0100X". A value that grows a digit, such as "99" to
            ' "100", is simply longer.
            Dim newint = intpart + 1
            Dim newvalue = CStr(newint)
            If (newvalue.Length < intlength) Then
                Dim nbpadding = intlength - newvalue.Length
                For i = 0 To nbpadding - 1
                    newvalue = "0" & newvalue
                Next
            End If

            sNextBadge = firstbadge & newvalue & secondbadge


        End If
        ' Assigning the function name sets the return value; an empty string means no next number
        ' could be derived.
        GetNextAutoIncrementBadgeNo = sNextBadge

    End Function


    '--------------------------------------------------------------------------------------
    Public Function GetZoneOccupancy(iZoneID As Integer, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Integer
        '--------------------------------------------------------------------------------------

        Dim iCount As Integer = 0

        ' Counts occupancy rows whose current zone is an inside zone (zone_outside = 0), ignoring
        ' soft-deleted zones, occupancy records and users. The join on users.id =
        ' user_occupancy.id relies on occupancy rows sharing the user's id.
        Dim sSQL As String = "SELECT COUNT(user_occupancy.id) as count from zones INNER JOIN user_occupancy on user_occupancy.current_zone_id = zones.id
                                                                      INNER JOIN users on users.id=user_occupancy.id
                                                                      where zone_outside =0  AND zones.deleted_at IS NULL AND user_occupancy.deleted_at IS NULL AND 
                                                                        users.deleted_at IS NULL"
        ' Any negative zone ID skips the zone condition, so the count covers every inside zone.
        If iZoneID >= 0 Then
            sSQL &= " AND zones.id = " & iZoneID
        End If

        Dim drc As DataRowCollection = modDatabase.GetDataRowsBySQL(sSQL, conn, trans, "", -1)
        If drc IsNot Nothing AndAlso drc.Count > 0 Then
            ' The function returns 0 when no rows come back; -1 is passed to NullToInt as its
            ' fallback for a null count.
            iCount = NullToInt(drc(0)("count"), -1)
        End If
        Return iCount
    End Function

    '---------------------------------------------------------------------
    Public Function GetRowFromID(lID As Integer, sTable As String,
                                 Optional sFields As String = "*",
                                 Optional conn As DbConnection = Nothing) As DataRow
        '---------------------------------------------------------------------

        Dim bCloseConnInFunction As Boolean
        ' Filled by the data adapter; only its first row is returned.
        Dim dt As New DataTable()
        Dim sSQL As String

        ' Ownership rule: a connection created here is closed and disposed in Finally, while a
        ' caller's connection is left open.
        bCloseConnInFunction = (conn Is Nothing)

        Try

            ' lID is numeric, but sFields and sTable are pasted into the SQL as given, so callers
            ' pass column expressions such as CAST(...) through sFields.
            sSQL = "Select " & sFields & " FROM " & sTable & " WHERE id =" & lID

            'table adapter approach
            If bCloseConnInFunction Then
                ' Opens a connection from the global connection string when the caller supplied
                ' none.
                conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.None)
                conn.Open()
            End If

            'Retrieve the row from the database.
            modDatabase.NewDbDataAdapter(sSQL, conn).Fill(dt)

            ' Only the first row is returned. If several rows share the id, the rest are ignored.
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)
            End If

        Catch ex As Exception
            ' Errors are shown to the user rather than raised, and the function then falls through
            ' to return Nothing.
            MsgBox("Error accessing database: " & ex.Message)
        Finally
            If bCloseConnInFunction Then
                ' The Finally block runs even after the Return above, so the owned connection is
                ' released before the row reaches the caller.
                If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then conn.Close()
                If conn IsNot Nothing Then conn.Dispose()
            End If
        End Try

        'row not found.
        Return Nothing

    End Function
    '---------------------------------------------------------------------

    '---------------------------------------------------------------------
    Public Function GetPaginatedDataSet(sTable As String, sFields As String, sWhere As String, sOrderBy As String, iLimit As Integer, iOffset As Integer,
                                         Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As DataSet
        '---------------------------------------------------------------------

        Dim sql As String = ""
        ' Receives any error text from GetDataSetBySQL; it is not passed back to the caller.
        Dim sError As String = ""
        Dim sLimit As String = ""
        Dim sOffset As String = ""

        If sFields = "" Then sFields = "*"
        If sWhere <> "" Then
            ' The check is case-insensitive and ignores surrounding spaces, so both "where x=1"
            ' and "x=1" become a proper WHERE clause.
            If Not sWhere.Trim.ToLower.StartsWith("where") Then
                sWhere = "WHERE " & sWhere
            End If
        End If

        ' Zero or negative limit and offset values add no LIMIT or OFFSET text.
        If iLimit > 0 Then sLimit = "LIMIT " & iLimit
        If iOffset > 0 Then sOffset = "OFFSET " & iOffset

        ' A default sort is always supplied: by name for the users table, by name for every other
        ' table. That table must therefore have a name column.
        If String.IsNullOrEmpty(sOrderBy) Then
            If sTable = "users" Then
                sOrderBy = "last_name ASC, first_name ASC"
            Else
                sOrderBy = "name"
            End If
        End If

        ' From here on sOrderBy holds the full "ORDER BY ..." clause that the ROW_NUMBER window
        ' below needs.
        If sOrderBy <> "" Then sOrderBy = "ORDER BY " & sOrderBy

        'Get 'type' of database either via global value, or if the connection is a transactable, by the type of conn set.
        Dim dbType As DB_TYPES = modDatabase.g_iConnType

        ' The runtime type of a supplied connection overrides the global setting. A SQLite
        ' connection is treated as the ODBC type and takes the LIMIT/OFFSET path.
        If conn IsNot Nothing Then
            If TypeOf conn Is SQLiteConnection Then
                dbType = DB_TYPES.ODBC
            ElseIf TypeOf conn Is SqlClient.SqlConnection Then
                dbType = DB_TYPES.SQLServer
            End If
        End If

        'If a SQL server with a limit/ offset statement that isn fancy.
        If sOffset <> "" AndAlso dbType = DB_TYPES.SQLServer Then

            'ms sql server's offset/limit implementation sucks..we need a specialized syntax.
            If String.IsNullOrEmpty(sOrderBy) Then
                'you MUST have an order by clause for the rank to work, even if you don't see the need to (think of partition clause for firstname/lastname groups and order by for sorting)
                sOrderBy = "ORDER BY name ASC"
            End If

            ' Example: iOffset=20 and iLimit=10 select rowNo BETWEEN 21 AND 30. With no limit,
            ' every row after 20 is returned. The leading semicolon ends any earlier statement
            ' before the WITH.
            sql = ";WITH results AS(" &
                    "SELECT rowNo=ROW_NUMBER() OVER(" & sOrderBy & ")," & sFields &
                    " FROM " & sTable & " " & sWhere & ")" &
                    If(iLimit > 0, " SELECT * from results WHERE rowNo BETWEEN " & iOffset + 1 & " AND " & iOffset + iLimit,
                       " SELECT * from results WHERE rowNo > " & iOffset)

        Else
            'Not SQLServer or just don't have paging.
            sql = "SELECT " & sFields & " FROM  " & sTable & " " & sWhere & " " & sOrderBy & " " & sLimit & " " & sOffset

        End If

        ' When there is no offset, SQL Server also takes the generic text above, with only the
        ' LIMIT clause appended.
        Return GetDataSetBySQL(sql, conn, trans, sError)


    End Function


    '---------------------------------------------------------------------
    Public Function FillImageListFromDB(iEmpID As Integer, ByVal ils As ImageList,
                                        conn As DbConnection, trans As DbTransaction) As Integer
        '---------------------------------------------------------------------

        Dim bCloseConnInFunction As Boolean
        ' Created only after the cache check, so a cache hit never touches the database.
        Dim cmd As DbCommand = Nothing
        Dim sSQL As String
        Dim dr As DbDataReader = Nothing
        ' Top-left position for drawing the scaled picture inside the ImageList cell; one
        ' coordinate stays zero.
        Dim iptHalf As New Point
        ' Size of the scaled picture; it is reused across loop iterations and fully reassigned
        ' each time.
        Dim izeHalf As New Size
        Dim sKey As String

        bCloseConnInFunction = (conn Is Nothing)


        'Create query for Database
        If g_iConnType = DB_TYPES.ODBC Then
            ' ODBC/SQLite needs the explicit CAST so that the reader returns a byte array for the
            ' thumbnail column.
            sSQL = "SELECT CAST(pictures.thumbnail as BLOB) as thumbnail  FROM users left join pictures on users.picture_id = pictures.id WHERE users.id=@user_id AND thumbnail IS NOT NULL"
        Else
            sSQL = "SELECT pictures.thumbnail as thumbnail FROM users left join pictures on users.picture_id = pictures.id WHERE users.id=@user_id AND thumbnail IS NOT NULL"
        End If

        ' Images are cached in the ImageList under the user ID as their key, so repeated calls for
        ' one user cost one query.
        sKey = iEmpID.ToString

        'If the ImageList contains an image with the specified key, no need to connect, just get the index.
        If ils.Images.ContainsKey(sKey) Then
            Return ils.Images.IndexOfKey(sKey)
        End If

        'Initialize the Params collection
        Dim param As DbParameter = modDatabase.NewDbParameter("user_id", DbType.Int32, iEmpID, -1)
        ' The default result is the shared blank-face entry. It is replaced with the user ID only
        ' after a picture has actually been decoded.
        sKey = "Blank Face"

        Try
            If bCloseConnInFunction Then
                conn = modDatabase.NewDBConnection(modDatabase.g_sConn, modDatabase.DB_TYPES.None)
                conn.Open()
            End If

            'Retrieve the picture from the database.
            cmd = modDatabase.NewDbCommand(sSQL, conn)
            cmd.Parameters.Add(param)

            ' Enlisting the command in the caller's transaction lets it read rows that the
            ' transaction has not yet committed.
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If
            dr = cmd.ExecuteReader

            If dr.HasRows Then
                While dr.Read

                    ' The query filters out null thumbnails, so only zero-length arrays need the
                    ' blank-face fallback below.
                    Dim rgby As Byte() = dr("thumbnail")

                    If rgby.Length = 0 Then
                        'No thumbnail defined, return blank face image
                        If ils.Images.ContainsKey("Blank Face") Then
                            Exit While
                        Else
                            ' The blank face is added once and shared by every user without a
                            ' picture.
                            ils.Images.Add("Blank Face", My.Resources.blank_face)
                            Exit While
                        End If
                    End If

                    Dim ms As New MemoryStream(rgby)
                    ' Decoding failures throw into the empty Catch, leaving the blank-face key as
                    ' the result.
                    Dim bmp As New Bitmap(ms)

                    sKey = iEmpID.ToString

                    If Not ils.Images.ContainsKey(sKey) Then

                        'Scale the image to fit in the ImageList's dimensions.
                        'We just need to find out the limiting dimension and scale the other dimension to match it.
                        iptHalf = New Point()   'the amount the pic needs to be shifted for excess real estate to be cropped off.
                        ' The larger of the two ratios is the limiting side. Example: a 200x100
                        ' picture in a 64x64 list gives dX=3.125 and dY=1.5625.
                        Dim dXScale As Double = bmp.Width / ils.ImageSize.Width
                        Dim dyScale As Double = bmp.Height / ils.ImageSize.Height
                        If dXScale > dyScale Then
                            'scale the height
                            izeHalf.Height = bmp.Height / dXScale
                            izeHalf.Width = bmp.Width / dXScale
                            iptHalf.Y = (ils.ImageSize.Height - izeHalf.Height) / 2
                        Else
                            'scale the width
                            izeHalf.Height = bmp.Height / dyScale
                            izeHalf.Width = bmp.Width / dyScale
                            ' Tall pictures are scaled by the height ratio and centred
                            ' horizontally instead.
                            iptHalf.X = (ils.ImageSize.Width - izeHalf.Width) / 2
                        End If
                        Dim bmpScaled As New Bitmap(bmp, izeHalf)

                        'create a new image the size of the ImageList.
                        Dim bmpNew As New Bitmap(ils.ImageSize.Width, ils.ImageSize.Height)

                        Dim g As Graphics = Graphics.FromImage(bmpNew)
                        ' The white fill shows as bands on the side the scaled picture does not
                        ' cover.
                        g.FillRectangle(Brushes.White, New Rectangle(0, 0, ils.ImageSize.Width, ils.ImageSize.Height))
                        g.DrawImage(bmpScaled, iptHalf)
                        ' Cached under the user ID, which the early ContainsKey check finds on
                        ' later calls.
                        ils.Images.Add(iEmpID.ToString, bmpNew)
                        ' Graphics and intermediate bitmaps are disposed; the composed bmpNew
                        ' stays alive because the ImageList holds it.
                        g.Dispose()
                        bmpScaled.Dispose()
                    End If
                    bmp.Dispose()
                    ms.Dispose()

                End While


            Else
                'no picture stored for this user record, add the blank face image to imagelist if not exist.
                If Not ils.Images.ContainsKey("Blank Face") Then
                    ' A user with no thumbnail row returns the blank-face index.
                    ils.Images.Add("Blank Face", My.Resources.blank_face)
                End If
            End If

            dr.Close()

        Catch ex As Exception

        Finally
            ' The reader is always closed; the command and connection are closed only when this
            ' function opened the connection.
            ' Exceptions are swallowed, and the key falls back to the blank face.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            ' Command and connection are closed together only when the connection was opened here.
            ' A caller's connection stays open for its transaction.
            If bCloseConnInFunction Then CloseCmdAndConn(cmd, conn)

        End Try

        'return the index of the image in the imagelist
        Return ils.Images.IndexOfKey(sKey)

    End Function

    '---------------------------------------------------------------------
    Public Function AddSingleRecordToGrid(ByRef dgv As DataGridView, badgeAct As ActivityData, Optional bInsertAtIndex0 As Boolean = False, Optional bUpdateGrid As Boolean = True, Optional conn As DbConnection = Nothing, Optional pic As Byte() = Nothing) As Boolean
        '---------------------------------------------------------------------

        Dim row As DataGridViewRow
        ' Warning text pulled from the activity's full_text under the "WARN" key; a non-empty
        ' value marks the row as a warning.
        Dim sMatched As String
        Dim bWarning As Boolean

        Try
            row = New DataGridViewRow()
            ' Creates cells matching the grid's columns. The code below assumes columns 0 to 7:
            ' name, picture, time, start zone or login state, end zone, door, reader, result.
            row.CreateCells(dgv)

            'Add the new activity to the grid

            'check to see if it is a warning access
            bWarning = False

            sMatched = ""
            sMatched = ParseURL(badgeAct.full_text, "WARN")

            If Not String.IsNullOrEmpty(sMatched) Then
                bWarning = True
            End If
            ' A name that is empty or "Unknown User" means the badge has no registered owner.
            row.Cells(0).Value = badgeAct.user_name

            'if the name field is an empty string or Unknown user
            If row.Cells(0).Value = "" OrElse row.Cells(0).Value = "Unknown User" Then
                'that means we have a badge number swipe access from an unregistered user in the DB
                Dim sUnknownUser As String = "Unknown Badge: " & badgeAct.badge_no
                row.Cells(0).Value = sUnknownUser

                ' Unknown badges turn yellow only when entry was denied. Granted unknown badges
                ' keep the default colour.
                If Not badgeAct.entry_granted Then
                    For Each cell As DataGridViewCell In row.Cells
                        cell.Style.BackColor = Color.Yellow
                    Next
                End If

            ElseIf Not badgeAct.entry_granted OrElse bWarning = True Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Orange
                Next

            End If

            ' Picture lookups are skipped entirely when the picture column is hidden.
            If dgv.Columns(1).Visible = True Then
                If pic IsNot Nothing Then
                    ' A caller-supplied picture avoids two database reads per row, which matters
                    ' when many rows are loaded.
                    row.Cells(1).Value = pic
                Else
                    ' Reads the user's picture_id; an empty result means no picture is linked.
                    Dim sPicID As String = modDatabase.GetFieldFromID(badgeAct.user_id, "users", "picture_id", "", conn, Nothing, "id", "", True)

                    If sPicID <> "" Then
                        Dim drPic As DataRow = Nothing
                        If g_iConnType = DB_TYPES.ODBC Then
                            ' The string ID converts implicitly to GetRowFromID's integer
                            ' parameter. The cast returns the tiny image as bytes on ODBC/SQLite.
                            drPic = GetRowFromID(sPicID, "pictures", "CAST(tiny as BLOB) as tiny", conn)
                        Else
                            drPic = GetRowFromID(sPicID, "pictures", , conn)
                        End If

                        If drPic IsNot Nothing AndAlso drPic("tiny") IsNot DBNull.Value Then
                            ' Both a missing picture row and a null tiny column fall back to the
                            ' small blank-face resource.
                            row.Cells(1).Value = drPic("tiny")
                        Else
                            row.Cells(1).Value = My.Resources.small_blank_face
                        End If
                    Else
                        row.Cells(1).Value = My.Resources.small_blank_face
                    End If
                End If
            End If

            ' Timestamps are converted to local time, then formatted with the configured pattern
            ' under the invariant culture, so the result does not depend on the machine's culture.
            row.Cells(2).Value = badgeAct.timestamp.ToLocalTime().ToString(modXpressEntry.g_Settings.TimestampDisplayFormat, CultureInfo.InvariantCulture)


            ' Reader activity has no zone movement. Column 3 shows Login until logged_out_at is
            ' set, and column 4 is cleared.
            If TypeOf badgeAct Is ReaderActivityData Then
                Dim ract As ReaderActivityData = badgeAct
                If ract.logged_out_at.HasValue = False Then
                    row.Cells(3).Value = "Login"
                    row.Cells(4).Value = ""
                Else
                    row.Cells(3).Value = "Logout"
                    row.Cells(4).Value = ""
                End If
            Else
                row.Cells(3).Value = badgeAct.zone_start_name
                row.Cells(4).Value = badgeAct.zone_end_name
            End If

            row.Cells(5).Value = badgeAct.door_name
            row.Cells(6).Value = badgeAct.reader_name
            ' Result column: denial notes first, then warning text, otherwise True. A denied row
            ' with a warning shows only the notes.
            If Not badgeAct.entry_granted Then
                row.Cells(7).Value = badgeAct.notes

            ElseIf bWarning = True Then
                row.Cells(7).Value = "Warning: " & sMatched
            Else
                row.Cells(7).Value = True
            End If


            ' Inserting at index 0 keeps the newest activity at the top of the grid.
            If bInsertAtIndex0 = True Then
                dgv.Rows.Insert(0, row)
            Else
                dgv.Rows.Add(row)

            End If

            ' Callers adding many rows can pass False and refresh once at the end.
            If bUpdateGrid = True Then
                dgv.Update()
            End If
            row = Nothing

            Return True

        Catch ex As Exception
            ' Failures are shown to the user, and False tells the caller that no row was added.
            MsgBox("Failed to retrieve activity history from database: " & ex.Message)
            Return False
        End Try
    End Function

    '---------------------------------------------------------------------
    Public Function IsFirstMusterActivityForSite(iMusterSiteID As Integer, conn As DbConnection, trans As DbTransaction) As Boolean
        '---------------------------------------------------------------------
        Dim sError As String = ""
        ' Stays False for both zero and several open activities.
        Dim bIsFirst As Boolean = False

        Dim sFilter = ""
        ' A site ID of zero or less drops the site condition and checks all open muster
        ' activities.
        If iMusterSiteID > 0 Then
            sFilter = " AND muster_site_id =" & iMusterSiteID
        End If
        ' Open activities are those with no muster_id. LIMIT 2 is enough to tell exactly one from
        ' more than one without counting them all.
        Dim dt As DataTable = modDatabase.GetDataTableBySQL("SELECT id FROM muster_activities WHERE muster_id IS NULL AND deleted_at IS NULL " & sFilter & " LIMIT 2 ", conn, trans, sError)
        ' True only when exactly one open activity exists, so the call is meant to follow the
        ' insert of that first activity.
        If dt IsNot Nothing AndAlso dt.Rows.Count = 1 Then bIsFirst = True

        Return bIsFirst
    End Function

    '---------------------------------------------------------------------
    Public Function FlagReadersMusterStart(iMusterSiteID As Integer, conn As DbConnection, trans As DbTransaction) As Boolean
        '---------------------------------------------------------------------
        Dim sError As String = ""
        ' Targets readers opted into muster switching whose profile belongs to the mustering group
        ' with the given site ID.
        Dim sWhere As String = "WHERE switch_to_muster <> 0 AND 
                            profile_id IN(SELECT id FROM reader_profiles WHERE mustering_group_id=" & iMusterSiteID & ")"
        Dim lstFieldNames As New List(Of String)
        Dim lstValues As New List(Of Object)
        lstFieldNames.Add("muster_mode")
        ' Sets muster_mode to 1 on every matching reader in one update; the parallel lists pair
        ' field names with values by position.
        lstValues.Add(1)

        ' Returns UpdateRecord's success flag; error text goes into sError and is not passed on.
        Return UpdateRecord(lstFieldNames, lstValues, "readers", g_sConn, sWhere, -1, conn, trans, sError, False)

    End Function


    '---------------------------------------------------------------------
    Public Function GetFilteredActWhereStatement(lstZoneIDs As List(Of Integer), sFilterText As String) As String
        '---------------------------------------------------------------------
        Dim sWhere As String = ""
        ' A missing list, an empty list, or a -1 entry means all zones, limited to inside zones
        ' (zone_outside = 0).
        If lstZoneIDs Is Nothing OrElse lstZoneIDs.Count = 0 OrElse lstZoneIDs.Contains(-1) Then
            sWhere = "users.deleted_at IS NULL AND user_occupancy.deleted_at IS NULL AND zones.zone_outside = 0"
        Else
            Dim sZones As String = ""
            For Each iZone As Integer In lstZoneIDs
                sZones &= iZone & ","
            Next
            ' Example: zones 3 and 7 build "3,7," and the trim turns it into "3,7" for the IN
            ' list. This branch does not test zone_outside.
            sZones = sZones.TrimEnd(",")
            sWhere = "users.deleted_at Is NULL And user_occupancy.deleted_at IS NULL And user_occupancy.current_zone_id IN " & " (" & sZones & ")"
        End If

        If Not String.IsNullOrWhiteSpace(sFilterText) Then
            If modDatabase.g_iConnType = modDatabase.DB_TYPES.MySQL Then
                ' MySQL treats backslash as an escape inside string literals, so it is doubled
                ' there first.
                sFilterText = Replace(sFilterText, "\", "\\")
            End If
            ' Doubling single quotes keeps a name such as O'Neil inside the literal: O'Ne becomes
            ' O''Ne.
            sFilterText = Replace(sFilterText, "'", "''")
            ' The default form uses || concatenation (SQLite). MySQL and SQL Server need their own
            ' syntax, chosen below.
            Dim sFullName As String = "(first_name || ' ' || last_name)"
            If modDatabase.g_iConnType = modDatabase.DB_TYPES.MySQL Then
                sFullName = "CONCAT(first_name, ' ', last_name)"
            ElseIf modDatabase.g_iConnType = modDatabase.DB_TYPES.SQLServer Then
                sFullName = "(first_name + ' ' + last_name)"
            End If
            ' Full name, company and zone match anywhere in the text, while first and last name
            ' match only as a prefix. The returned text has no leading WHERE and needs users,
            ' user_occupancy, zones and companies in the caller's query.
            sWhere &= " And (" & sFullName & " LIKE '%" & sFilterText & "%' OR last_name Like '" & sFilterText & "%' OR first_name Like '" & sFilterText & "%' OR companies.name Like '%" & sFilterText & "%' OR zones.name Like '%" & sFilterText & "%') "
        End If

        Return sWhere

    End Function

    '----------------------------------------------------------------------------------------------------
    Public Function GetActivitySQLFilterText(sFilterText As String)
        '----------------------------------------------------------------------------------------------------
        Dim sSQLFilter
        ' Escaping follows the same order as GetFilteredActWhereStatement: backslashes on MySQL,
        ' then single quotes.
        If modDatabase.g_iConnType = modDatabase.DB_TYPES.MySQL Then
            sFilterText = Replace(sFilterText, "\", "\\")
        End If
        sFilterText = Replace(sFilterText, "'", "''")
        If modDatabase.g_iConnType = modDatabase.DB_TYPES.MySQL Then
            ' Matches the full name both with and without the middle initial. Example: "Ann", "B",
            ' "Lee" gives "Ann B Lee" and also "Ann Lee", and a blank mi yields "Ann Lee" for both
            ' forms.
            sSQLFilter = "((CONCAT(first_name, if(mi='' or mi IS NULL,' ', CONCAT(' ', mi, ' ')),last_name)) LIKE '%" & sFilterText & "%' OR (CONCAT(first_name,' ',last_name)) LIKE '%" & sFilterText & "%' OR last_name Like '%" & sFilterText & "%' OR c.name Like '%" & sFilterText & "%' OR  door.name Like '%" & sFilterText & "%' OR reader.name Like '%" & sFilterText & "%' OR z1.name Like '%" & sFilterText & "%' OR end_zone.name Like '%" & sFilterText & "%') "
        Else
            ' The SQLite form of the same test, using IFNULL and CASE in place of MySQL's if() and
            ' CONCAT.
            sSQLFilter = "((first_name || CASE WHEN (IFNULL(mi,'')='') THEN ' ' ELSE (' ' || mi || ' ') END || last_name) LIKE '%" & sFilterText & "%' OR ((first_name || ' ' || last_name)) LIKE '%" & sFilterText & "%' OR last_name Like '%" & sFilterText & "%' OR c.name Like '%" & sFilterText & "%' OR  door.name Like '%" & sFilterText & "%' OR reader.name Like '%" & sFilterText & "%' OR z1.name Like '%" & sFilterText & "%' OR end_zone.name Like '%" & sFilterText & "%') "

        End If
        ' The fragment is wrapped in parentheses and is used inside an activity query that defines
        ' the aliases c, door, reader, z1 and end_zone.
        Return sSQLFilter
    End Function

End Module
