' Builds and runs the activity-history search on the main form, and also handles a few server-log
' tab events. GenerateHistorySQL turns the filter controls into dialect-specific SQL. It either
' pairs each entry activity with its exit through paired_activity_id or lists single activities,
' and in paired mode CreateSkipOutsideZonesSQL supplies outside-zone exclusions.
' SearchActivityHistory runs that text on a new connection, converts timestamp columns to local
' time, binds the table to dgvActHistory and hides ID. The server-log handlers refresh the log,
' save the date-filter checkbox states, and show the decoded data of the selected log rows; most
' handlers do nothing while m_bLoadingForm is set.
Imports XPressEntryServer.ActivityForms
Imports XPressEntryServer.ConfigForms
Imports System.Data.Common
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports Ralvaria
Imports Ralvaria.Utilities
Imports Ralvaria.Emails
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Forms
Imports System.Text

Partial Public Class frmMain
    Inherits frmRTLBase

#Region "Main Form"

#Region "Activity History Tab"

    ''' <summary>
    ''' Doubles each single quote so a configurable caption can sit inside a quoted SQL alias, e.g.
    ''' "Driver's" becomes "Driver''s"; Nothing gives an empty string.
    ''' </summary>
    Private Function SqlEscape(ByVal sText As String) As String
        If sText Is Nothing Then Return ""
        Return sText.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the complete query text. The select part (sSQL), filters (sWhere) and ordering
    ''' (sOrder) are built separately and joined at the end, then the row limit is applied.
    ''' bShowDeleted keeps rows whose deleted_at is set, and g_iConnType picks the SQL dialect for
    ''' each branch.
    ''' </summary>
    Private Function GenerateHistorySQL(ByVal bShowDeleted As Boolean) As String
        Dim sSQL = ""
        Dim sWhere As String = ""
        Dim sOrder As String = ""

        ' Reused for every selected combo or list entry; only its ID is read and written straight
        ' into the SQL as a number.
        Dim cboItem As ItemWithID

        ' Paired mode makes one row per entry activity (badge_in), left-joined to its exit
        ' (badge_out). ID is the exit's id, or -1 when no exit is paired yet.
        If chkAHPairedActivities.Checked Then
            ' SQLite joins text with || and gets the stay length from strftime('%s') epoch
            ' seconds, padding each part below 10 by hand. For 3725 seconds: 3725/3600=1 gives
            ' "01", 3725/60%60=2 gives "02" and 3725%60=5 gives "05", so the result is "01:02:05".
            ' Hours are not wrapped at 24 here. The WHERE keeps only activities whose start and
            ' end zones differ.
            If g_iConnType = DB_TYPES.SQLite Then
                sSQL = "SELECT " &
                       "CASE " &
                       "WHEN badge_out.id  IS NULL THEN -1 " &
                       "ELSE badge_out.id " &
                       "END AS 'ID', " &
                       "CASE WHEN badge_in.entry_granted = 0 THEN 'False' ELSE 'True' END as 'Access Granted', " &
                       " CASE WHEN last_name IS NULL then '' ELSE last_name END " &
                       " || ', ' " &
                       "||  CASE WHEN first_name IS NULL THEN '' ELSE first_name END " &
                       "||' ' || CASE WHEN mi IS NULL THEN '' ELSE mi END " &
                       " AS '" & SqlEscape(g_Settings.NCUser) & "', " &
                       "badge_in.badge_no as 'Badge #'," &
                       "users.employee_no as 'Employee #', " &
                       "CASE WHEN badge_in.company <> '' THEN badge_in.company ELSE companies.name END AS Company, " &
                       "badge_in.timestamp AS 'Time Entered'," &
                       "badge_out.timestamp AS 'Time Exited', " &
                       "readers.name as 'Reader'," &
                       "zone_in.name AS '" & SqlEscape(g_Settings.NCZone) & "', " &
                       "CASE WHEN ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) / 3600) < 10 THEN '0' || ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) / 3600) ELSE ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) / 3600) END || ':' || " &
                       "CASE WHEN ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) / 60 % 60) < 10 THEN '0' || ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) / 60 % 60) ELSE ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) / 60 % 60) END || ':' || " &
                       "CASE WHEN ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) % 60) < 10 THEN '0' || ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) % 60) ELSE ((strftime('%s', badge_out.timestamp) - strftime('%s',badge_in.timestamp)) % 60) END  'Time Inside'," &
                       "door_in.name AS '" & SqlEscape(g_Settings.NCDoor) & " Entered', " &
                       "door_out.name AS '" & SqlEscape(g_Settings.NCDoor) & " Exited' " &
                       "FROM badge_activities badge_in " &
                       "LEFT JOIN badge_activities badge_out ON badge_out.id = badge_in.paired_activity_id " &
                       "LEFT JOIN users ON (users.id = badge_in.user_id) " &
                       "LEFT JOIN readers ON (readers.id = badge_in.reader_id) " &
                       "LEFT JOIN badges ON badges.id = badge_in.badge_id " &
                       "LEFT JOIN companies ON (users.company_id = companies.id) " &
                       "LEFT JOIN doors door_in ON (door_in.id = badge_in.door_id) " &
                       "LEFT JOIN doors door_out ON (door_out.id = badge_out.door_id) " &
                       "LEFT JOIN zones zone_in ON (zone_in.id = badge_in.zone_end_id) " &
                       "WHERE badge_in.zone_start_id <> badge_in.zone_end_id "
                ' Both sides must be undeleted. An entry with no exit still passes, because the
                ' left join leaves badge_out.deleted_at NULL.
                If Not bShowDeleted Then
                    sSQL = sSQL & " AND (badge_in.deleted_at IS NULL)  AND (badge_out.deleted_at IS NULL) "
                End If

            ElseIf g_iConnType = DB_TYPES.MSSQL Then
                ' On SQL Server, Access Granted shows the warning text from notes. SUBSTRING from
                ' position 6 skips the five-character 'WARN=' prefix. Time Inside becomes days
                ' plus HH:MM:SS: 90061 seconds gives 1 day, (90061/3600)%24=1, (90061/60)%60=1 and
                ' 90061%60=1, so "1 Days 01:01:01".
                sSQL = "SELECT " &
                      "CASE  " &
                      "WHEN badge_out.id  IS NULL THEN -1 " &
                      "ELSE badge_out.id " &
                      "END AS 'ID', " &
                      "CASE " &
                      "WHEN badge_in.notes Like 'WARN=%' THEN 'Warning: ' + SUBSTRING(badge_in.notes,6,100)  " &
                      "WHEN badge_in.entry_granted = 0 THEN 'False' " &
                      "ELSE 'True' " &
                      "END as 'Access Granted'" &
                      ",  CASE WHEN last_name IS NULL then '' ELSE last_name END " &
                      " + ', ' " &
                      "+  CASE WHEN first_name IS NULL THEN '' ELSE first_name END " &
                      "+ ' ' + CASE WHEN mi IS NULL THEN '' ELSE mi END " &
                      " AS '" & SqlEscape(g_Settings.NCUser) & "', " &
                      "badge_in.badge_no as 'Badge #'," &
                      "users.employee_no as 'Employee #', " &
                      "CASE WHEN badge_in.company <> '' THEN badge_in.company ELSE companies.name END AS Company, " &
                      "badge_in.timestamp as 'Time Entered', " &
                      "badge_out.timestamp as 'Time Exited', " &
                      "readers.name as 'Reader'," &
                      "zone_in.name AS '" & SqlEscape(g_Settings.NCZone) & "', " &
                      "CAST((DATEDIFF(SECOND, badge_in.timestamp, badge_out.timestamp) / 86400) AS VARCHAR) + ' Days ' + " &
                      "Right('0' + CAST((DATEDIFF(SECOND, badge_in.timestamp, badge_out.timestamp) / 3600) % 24 AS VARCHAR), 2) + ':' + " &
                      "Right('0' + CAST((DATEDIFF(SECOND, badge_in.timestamp, badge_out.timestamp) / 60) % 60 as VARCHAR), 2) + ':' +  " &
                      "Right('0' + CAST(DATEDIFF(SECOND, badge_in.timestamp, badge_out.timestamp) % 60 AS VARCHAR), 2) as 'Time Inside', " &
                      "door_in.name AS '" & SqlEscape(g_Settings.NCDoor) & " Entered', " &
                      "door_out.name AS '" & SqlEscape(g_Settings.NCDoor) & " Exited' " &
                      "FROM badge_activities badge_in " &
                      "LEFT JOIN badge_activities badge_out ON badge_out.id = badge_in.paired_activity_id " &
                      "LEFT JOIN users ON (users.id = badge_in.user_id) " &
                      "LEFT JOIN readers ON (readers.id = badge_in.reader_id) " &
                      "LEFT JOIN badges ON badges.id = badge_in.badge_id " &
                      "LEFT JOIN companies ON (users.company_id = companies.id) " &
                      "LEFT JOIN doors door_in ON (door_in.id = badge_in.door_id) " &
                      "LEFT JOIN doors door_out ON (door_out.id = badge_out.door_id) " &
                      "LEFT JOIN zones zone_in ON (zone_in.id = badge_in.zone_end_id) " &
                      "WHERE badge_in.zone_start_id <> badge_in.zone_end_id "
                If Not bShowDeleted Then
                    sSQL = sSQL & " AND (badge_in.deleted_at IS NULL)  AND (badge_out.deleted_at IS NULL) "
                End If
            End If
            ' Paired filters start with the outside-zone exclusions, which may be empty. Every
            ' fragment begins with AND because the SELECT already ends in a WHERE clause.
            sWhere = CreateSkipOutsideZonesSQL()
            sOrder = "ORDER BY badge_in.timestamp DESC "

            ' Matches the company linked to the user record, not the free-text company stored on
            ' the activity.
            If chkCompany.Checked And cboAHCompanies.SelectedItem IsNot Nothing Then
                cboItem = CType(cboAHCompanies.SelectedItem, ItemWithID)
                sWhere = sWhere & "AND companies.id = " & cboItem.ID & " "
            End If

            ' A pair is kept if either its entry or its exit falls inside the range, which runs
            ' from 00:00:00 of the From day to 23:59:59 of the To day.
            If chkDate.Checked Then
                If g_iConnType = DB_TYPES.SQLite Then
                    ' SQLite converts the stored timestamp with 'localtime' before comparing it
                    ' with the local day bounds.
                    sWhere = sWhere & "AND (" &
                             "(datetime(badge_in.timestamp, 'localtime') >= datetime('" &
                             dtpAHFrom.Value.ToString("yyyy-MM-dd") &
                             " 00:00:00') AND datetime(badge_in.timestamp, 'localtime') <= datetime('" &
                             dtpAHTo.Value.ToString("yyyy-MM-dd") &
                             " 23:59:59')) OR (datetime(badge_out.timestamp, 'localtime') >= datetime('" &
                             dtpAHFrom.Value.ToString("yyyy-MM-dd") &
                             " 00:00:00') AND datetime(badge_out.timestamp, 'localtime') <= datetime('" &
                             dtpAHTo.Value.ToString("yyyy-MM-dd") &
                             " 23:59:59'))) "
                ElseIf g_iConnType = DB_TYPES.MSSQL Then
                    ' SQL Server shifts each stored timestamp to the server's current offset
                    ' (SYSDATETIMEOFFSET) and then compares it with the local day-bound strings.
                    sWhere = sWhere & "AND ((" &
                                        "(Convert(DateTime, SWITCHOFFSET(Convert(DateTimeOffset, badge_in.timestamp), DATENAME(tzOffset, SYSDATETIMEOFFSET()))) >= '" &
                                        dtpAHFrom.Value.ToString("yyyy-MM-dd") &
                                        " 00:00:00') AND (Convert(DateTime, SWITCHOFFSET(Convert(DateTimeOffset, badge_in.timestamp), DATENAME(tzOffset, SYSDATETIMEOFFSET()))) <= '" &
                                        dtpAHTo.Value.ToString("yyyy-MM-dd") &
                                        " 23:59:59')) " &
                                        "Or ((Convert(DateTime, SWITCHOFFSET(Convert(DateTimeOffset, badge_out.timestamp), DATENAME(tzOffset, SYSDATETIMEOFFSET()))) >= '" &
                                        dtpAHFrom.Value.ToString("yyyy-MM-dd") &
                                        " 00:00:00') And (Convert(DateTime, SWITCHOFFSET(Convert(DateTimeOffset, badge_out.timestamp), DATENAME(tzOffset, SYSDATETIMEOFFSET()))) <= '" &
                                        dtpAHTo.Value.ToString("yyyy-MM-dd") &
                                        " 23:59:59'))) "
                ElseIf g_iConnType = DB_TYPES.MySQL Then
                    ' MySQL compares only the DATE part, parsing the pickers' Text with
                    ' '%Y/%m/%d', so it depends on the pickers displaying that format.
                    sWhere = sWhere & "AND ((" &
                            "DATE(badge_in.timestamp) >= str_to_date('" &
                            dtpAHFrom.Text &
                            "','%Y/%m/%d') AND DATE(badge_in.timestamp) <= str_to_date('" &
                            dtpAHTo.Text &
                            "','%Y/%m/%d')) OR (DATE(badge_out.timestamp) >= str_to_date('" &
                            dtpAHFrom.Text &
                            "','%Y/%m/%d')"
                End If
            End If
            ' A pair matches if it entered or exited through the chosen door.
            If chkDoor.Checked And cboAHDoors.SelectedItem IsNot Nothing Then
                cboItem = cboAHDoors.SelectedItem
                sWhere = sWhere & "AND (door_in.id =" & cboItem.ID & " OR door_out.id =" & cboItem.ID & ") "
            End If
            ' Builds one OR group across all selected zones, matching either side's end zone. For
            ' zones 3 and 7 it gives "AND ( (badge_in.zone_end_id =3 OR badge_out.zone_end_id =3)
            ' OR (... =7 ...) ) ".
            If chkZones.Checked And lstAHZones.SelectedItems.Count > 0 Then
                Dim i = 0
                sWhere = sWhere & "AND ( "
                While i < lstAHZones.SelectedItems.Count
                    cboItem = CType(lstAHZones.SelectedItems.Item(i), ItemWithID)
                    If i > 0 Then
                        sWhere = sWhere & " OR "
                    End If
                    sWhere = sWhere & "(badge_in.zone_end_id =" & cboItem.ID & " OR badge_out.zone_end_id =" & cboItem.ID & ") "
                    i = i + 1
                End While
                sWhere = sWhere & ") "
            End If
            ' Reader matches on either the entry or the exit activity.
            If chkReader.Checked And cboAHReaders.SelectedItem IsNot Nothing Then
                cboItem = CType(cboAHReaders.SelectedItem, ItemWithID)
                sWhere = sWhere & "AND (badge_in.reader_id =" & cboItem.ID & " OR badge_out.reader_id =" & cboItem.ID & ") "
            End If
            ' User is matched only on the entry activity.
            If chkUser.Checked And cboAHUsers.SelectedItem IsNot Nothing Then
                cboItem = CType(cboAHUsers.SelectedItem, ItemWithID)
                sWhere = sWhere & "AND badge_in.user_id =" & cboItem.ID & " "
            End If
            If chkBadgeNo.Checked And txtAHBadge.Text.Trim <> "" Then
                Dim sBadges As String = ""
                ' CChar(vbCrLf) is just the carriage return, so the text splits on CR and the Trim
                ' below removes the leftover line feed. For "123", "45a" and "678" on separate
                ' lines, only the all-digit entries survive, giving "123,678".
                Dim badges As String() = txtAHBadge.Text.Split(CChar(vbCrLf))
                If badges IsNot Nothing AndAlso badges.Count > 0 Then
                    For Each badge As String In badges
                        If badge.Trim <> "" AndAlso badge.Trim.All(Function(ch) ch >= "0"c AndAlso ch <= "9"c) Then
                            sBadges &= badge.Trim & ","
                        End If
                    Next
                    ' Removes the trailing comma left by the loop.
                    sBadges = sBadges.Trim(CChar(","))
                End If
                ' When every entry is rejected, IN(NULL) is used; a comparison with NULL is never
                ' true, so no rows come back instead of the filter being dropped.
                If sBadges = "" Then sBadges = "NULL"
                sWhere = sWhere & "AND badge_in.badge_no IN(" & sBadges & ") "
            End If
            ' Matched against badge_type_id on either badge_activities row.
            If chkAHBadgeTypes.Checked And cboAHBadgeTypes.SelectedItem IsNot Nothing Then
                cboItem = CType(cboAHBadgeTypes.SelectedItem, ItemWithID)
                sWhere = sWhere & "AND (badge_in.badge_type_id =" & cboItem.ID & " OR badge_out.badge_type_id = " & cboItem.ID & " )"
            End If
        Else
            ' Single mode makes one row per activity. The Deleted column exists only when deleted
            ' rows are shown, so its position in the grid depends on bShowDeleted.
            sSQL = "SELECT ba.id AS 'ID', "
            If bShowDeleted Then
                sSQL = sSQL & "CASE WHEN ba.deleted_at IS NOT NULL THEN 'Yes' ELSE 'No' END as Deleted,"
            End If

            ' When enabled, the GPS columns sit between Timestamp and Attachments.
            Dim sGPSColumns = ""
            If g_Settings.ShowGPSColumnsInActivityHistory Then
                sGPSColumns = "ba.reader_gps As 'Reader GPS', ba.reader_gps_notes As 'GPS Notes', "
            End If

            ' Warned rows show Access Granted 'False', while Reason carries the warning text.
            ' Direction is Inter-Zone when neither zone is outside, Exiting when the end zone is
            ' outside, and Entering otherwise. Attachments counts activity_attachments rows of
            ' activity_type 1. Reason joins text with || on SQLite and + on the others.
            sSQL = sSQL & "CASE WHEN ba.notes LIKE 'WARN=%' THEN 'False' " _
                & "WHEN ba.entry_granted = 0 THEN 'False' " _
                & "ELSE 'True' " _
                & "END as 'Access Granted'," _
                & "ba.user_name AS '" & SqlEscape(g_Settings.NCUser) & "', " _
                & "ba.badge_no as 'Badge #'," _
                & "u.employee_no as 'Employee #'," _
                & "d.name as '" & SqlEscape(g_Settings.NCDoor) & "', " _
                & "r.name as Reader, " _
                & "CASE WHEN z1.zone_outside = 0 AND z2.zone_outside = 0 THEN 'Inter-Zone' " _
                & "WHEN z2.zone_outside <> 0 THEN 'Exiting' " _
                & "ELSE 'Entering' " _
                & "END as Direction, " _
                & "z1.name as 'Start " & SqlEscape(g_Settings.NCZone) & "', " _
                & "z2.name as 'End " & SqlEscape(g_Settings.NCZone) & "', " _
                & "CASE WHEN company IS NOT NULL THEN company ELSE " _
                & "companies.name END as Company, " _
                & "ba.timestamp As 'Timestamp', " _
                & sGPSColumns _
                & "(SELECT COUNT(id) from activity_attachments where activity_attachments.activity_id = ba.id AND activity_attachments.activity_type=1) as 'Attachments', " _
                & "CASE WHEN ba.notes LIKE 'WARN=%' THEN " & If(g_iConnType = DB_TYPES.SQLite, "'Warning: ' || SUBSTR(ba.notes,6,100)", "'Warning: ' + SUBSTRING(ba.notes,6,100)") & " ELSE ba.notes END as [Reason] " _
                & "FROM badge_activities as ba " _
                & "LEFT JOIN users u ON ba.user_id=u.id " _
                & "LEFT JOIN badges ON badges.id = ba.badge_id " _
                & "LEFT JOIN zones as z1 ON ba.zone_start_id=z1.id " _
                & "LEFT JOIN zones as z2 ON ba.zone_end_id=z2.id " _
                & "LEFT JOIN readers as r ON ba.reader_id=r.id " _
                & "LEFT JOIN doors as d ON ba.door_id=d.id " _
                & "LEFT JOIN companies ON u.company_id=companies.id "

            ' The always-true condition lets every later filter start with AND, whichever filters
            ' are on.
            sWhere = "WHERE (1=1) "
            If Not bShowDeleted Then
                sWhere = sWhere & " AND ba.deleted_at IS NULL "
            End If

            sOrder = "ORDER BY ba.timestamp DESC "

            ' Only the SQL Server branch uses this, to hold the From date at midnight.
            Dim dNow As Date
            If chkDate.Checked Then
                If g_iConnType = DB_TYPES.MySQL Then
                    ' Compares date parts against the pickers' Text, as in paired mode, so the
                    ' display format must be year/month/day.
                    sWhere = sWhere & "AND DATE(timestamp) >= str_to_date('" & dtpAHFrom.Text & "','%Y/%m/%d') AND " &
                             "DATE(timestamp) <= str_to_date('" & dtpAHTo.Text & "','%Y/%m/%d')"
                ElseIf g_iConnType = DB_TYPES.SQLite Then
                    ' The stored time is turned into local time before the whole-day comparison.
                    sWhere = sWhere & "AND datetime(ba.timestamp, 'localtime') >= datetime('" &
                             dtpAHFrom.Value.ToString("yyyy-MM-dd") &
                             "  00:00:00') AND datetime(ba.timestamp, 'localtime') <= datetime('" &
                             dtpAHTo.Value.ToString("yyyy-MM-dd") & " 23:59:59')"
                ElseIf g_iConnType = DB_TYPES.MSSQL Then
                    ' The bounds are 00:00:00 of the From date and 23:59:59 of the To date in
                    ' local time, converted to UTC as the timestamps are stored.
                    dNow = dtpAHFrom.Value.Date
                    ' At UTC+2, for example, the From midnight becomes 22:00:00 of the previous
                    ' day in UTC. The To bound is the next midnight minus one second, converted
                    ' the same way.
                    sWhere = sWhere & " AND ba.timestamp >= '" & dNow.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "' AND " _
                    & " ba.timestamp <= '" & dtpAHTo.Value.Date.AddDays(1).AddSeconds(-1).ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "' "
                End If
            End If
            ' The ID is read from the selected item by late binding, unlike the CType casts in
            ' paired mode.
            If chkCompany.Checked And cboAHCompanies.SelectedItem IsNot Nothing Then
                sWhere &= " AND companies.id =" & cboAHCompanies.SelectedItem.ID & " "
            End If
            If chkDoor.Checked And cboAHDoors.SelectedItem IsNot Nothing Then
                sWhere &= "AND d.id =" & cboAHDoors.SelectedItem.ID & " "
            End If
            ' In single mode a selected zone matches either the start or the end zone of the
            ' activity.
            If chkZones.Checked And lstAHZones.SelectedItems.Count > 0 Then
                Dim i = 0
                sWhere = sWhere & "AND ( "
                While i <> lstAHZones.SelectedItems.Count
                    If i > 0 Then
                        sWhere = sWhere & " OR "
                    End If
                    sWhere = sWhere & "(z1.id=" & lstAHZones.SelectedItems(i).ID & " OR " _
                        & "z2.id =" & lstAHZones.SelectedItems(i).ID & ") "

                    i = i + 1
                End While

                sWhere = sWhere & ") "
            End If
            If chkReader.Checked And cboAHReaders.SelectedItem IsNot Nothing Then
                sWhere &= "AND r.id =" & cboAHReaders.SelectedItem.ID & " "
            End If
            If chkUser.Checked And cboAHUsers.SelectedItem IsNot Nothing Then
                sWhere &= "AND ba.user_id =" & cboAHUsers.SelectedItem.ID & " "
            End If
            ' Same digits-only parsing and IN(NULL) fallback as in paired mode, applied to
            ' ba.badge_no.
            If chkBadgeNo.Checked And txtAHBadge.Text.Trim <> "" Then
                Dim sBadges As String = ""
                Dim badges As String() = txtAHBadge.Text.Split(CChar(vbCrLf))
                If badges IsNot Nothing AndAlso badges.Count > 0 Then
                    For Each badge As String In badges
                        If badge.Trim <> "" AndAlso badge.Trim.All(Function(ch) ch >= "0"c AndAlso ch <= "9"c) Then
                            sBadges &= badge.Trim & ","
                        End If
                    Next
                    sBadges = sBadges.Trim(CChar(","))
                End If
                If sBadges = "" Then sBadges = "NULL"
                sWhere = sWhere & "AND ba.badge_no IN(" & sBadges & ") "
            End If
            ' Badge type comes from the badges table joined by badge_id, not from the activity row
            ' as in paired mode.
            If chkAHBadgeTypes.Checked And cboAHBadgeTypes.SelectedItem IsNot Nothing Then
                sWhere = sWhere & "AND badges.badge_type_id =" & cboAHBadgeTypes.SelectedItem.ID & " "
            End If
        End If

        ' The limit must come after ORDER BY, so everything is joined before it is applied.
        sSQL = sSQL & sWhere & sOrder
        ' "all" is compared without regard to case. Any other choice is the row limit (TOP on SQL
        ' Server, LIMIT otherwise), and a selection must exist.
        If cboAHMaxRecords.SelectedItem.ToString.ToLower <> "all" Then
            If g_iConnType = DB_TYPES.MSSQL Then
                ' The first six characters ("SELECT") are dropped and "SELECT TOP n" is put in
                ' their place. This relies on both branches starting with SELECT: "SELECT
                ' ba.id..." with 500 becomes "SELECT TOP 500 ba.id...".
                sSQL = "SELECT TOP " & cboAHMaxRecords.SelectedItem & sSQL.Substring("SELECT".Length)
            Else
                ' sOrder ends with a space, so LIMIT follows it cleanly.
                sSQL &= "LIMIT " & cboAHMaxRecords.SelectedItem
            End If
        End If

        Return sSQL
    End Function

    'when history is set to show paired activities, this query tries to hide the rows that entered the facility (outside the zone in) and immediately went to the 'in' zone
    'if in zone is mistakenly the outside zone, the paired in and out will show 'same' enter and exit times and drivers will be confused
    Private Function CreateSkipOutsideZonesSQL() As String
        ' Reads every zone and adds "AND badge_in.zone_end_id <>id" for each one flagged
        ' zone_outside. With no outside zones it returns an empty string and nothing is excluded.
        Dim sb As New StringBuilder
        Try
            Dim sSQL = "SELECT * FROM zones"
            Dim sErr As String = ""
            Dim dtZones = modDatabase.GetDataRowsBySQL(sSQL, Nothing, Nothing, sErr, -1)
            For i = 0 To dtZones.Count - 1
                ' The flag is compared with True by late binding, so a nonzero stored value counts
                ' as outside.
                If dtZones(i)("zone_outside") = True Then
                    sb.Append("AND badge_in.zone_end_id <>" & dtZones(i)("id").ToString() & " ")
                End If
            Next
        Catch ex As Exception
            ' The error is logged, not raised, and whatever fragments were built so far are
            ' returned, so the search still runs.
            modXpressEntry.AddToAppSpecificDatabaseLog(modGeneral.GetExceptionText(ex, 25), Logging.LOG_TYPE.ErrorMsg, Logging.LOG_SOURCE.Server)
        End Try

        Return sb.ToString()
    End Function

    Private Sub SearchActivityHistory()
        ' Skipped while the form is loading, so the controls being set up do not fire queries.
        If m_bLoadingForm Then Return
        Dim cnn As DbConnection = Nothing
        Dim dr As DbDataReader = Nothing
        Dim cmd As DbCommand = Nothing
        Dim dt As New DataTable

        Try
            ' The search button stays disabled and the loading label visible until Finally
            ' restores them.
            lblAHNewRecords.Visible = False
            btnHistorySearch.Enabled = False
            lblLoading.Visible = True
            ' Columns are cleared because paired and single modes return different column sets,
            ' and the grid must rebuild them from the new table.
            dgvActHistory.Columns.Clear()
            ' The configured connection string gets ReadOnlyString() added and is opened for this
            ' search only.
            cnn = modDatabase.NewDBConnection(g_sConn & ReadOnlyString(), DB_TYPES.None)
            cnn.Open()


            cmd = modDatabase.NewDbCommand(GenerateHistorySQL(chkAHShowDeleted.Checked), cnn)
            dr = cmd.ExecuteReader()
            ' Load copies every row into the DataTable, so the grid does not depend on the reader
            ' afterwards.
            dt.Load(dr)

            If dt IsNot Nothing Then

                ' Column names here must match the aliases in GenerateHistorySQL ("Time Entered",
                ' "Time Exited", "Timestamp"). Renaming one there breaks this conversion, and NULL
                ' exit times are left as they are.
                For Each row As DataRow In dt.Rows
                    If chkAHPairedActivities.Checked Then
                        If row("Time Exited") IsNot DBNull.Value Then
                            Dim dTime As DateTime = CType(row("Time Exited"), DateTime)
                            row("Time Exited") = dTime.ToLocalTime()
                        End If
                        If row("Time Entered") IsNot DBNull.Value Then
                            Dim dTime As DateTime = CType(row("Time Entered"), DateTime)
                            row("Time Entered") = dTime.ToLocalTime()
                        End If
                    Else
                        If row("Timestamp") IsNot DBNull.Value Then
                            Dim dTime As DateTime = CType(row("Timestamp"), DateTime)
                            row("Timestamp") = dTime.ToLocalTime()
                        End If
                    End If
                Next

                ' Binding after the conversion makes the grid show local times.
                dgvActHistory.DataSource = dt
            Else
                dgvActHistory.DataSource = Nothing
            End If

            ' Both query modes alias their key as ID, so the column exists for hiding.
            dgvActHistory.Columns("ID").Visible = False

            ' The count comes from the grid rows after binding.
            lblAHRecordCount.Text = "Record Count: " & dgvActHistory.Rows.Count
        Catch ex As Exception
            ' On failure the message is shown and the Finally block still restores the UI.
            MsgBox(GetLocalizedResource("frmMain_9462_Problem_during_database_search_") & vbCrLf & ex.Message & vbCrLf &
                   GetLocalizedResource("frmMain_9463_if_problem_persists_contact_Ralvaria_wwwralvariacom"))
        Finally
            lblLoading.Visible = False
            btnHistorySearch.Enabled = True
            ' Finally also closes the command and the connection.
            modDatabase.CloseCmdAndConn(cmd, cnn)
            ' The user's hidden-column choices are applied again after each search, even a failed
            ' one, because the columns were rebuilt.
            SetActivityViewHiddenColumns()
        End Try
    End Sub

#End Region

#Region "Server Log"
    Private Sub dgvActivities_SelectionChanged(sender As Object, e As System.EventArgs)
        ' Ignored while the log is being filled, so reloading rows does not redraw the detail pane
        ' for each selection change.
        If m_bFillingLog Then Return
        DisplaySelectedActivityRows()
    End Sub

    ''' <summary>
    ''' Writes a block for each selected log row, or a "no data" message when nothing is selected.
    ''' Blocks follow the SelectedRows order and are separated by one blank line, with none after
    ''' the last.
    ''' </summary>
    Private Sub DisplaySelectedActivityRows()
        If dgvServerLog.SelectedRows.Count = 0 Then
            rtbServerLogData.Text = GetLocalizedResource("frmMain_9485_No_Activity_Data_to_display")
            Return
        End If
        rtbServerLogData.Text = ""
        For i = 0 To dgvServerLog.SelectedRows.Count - 1
            ' DataBoundItem is read by late binding to get the DataRow, so the grid must be bound
            ' to rows of a DataTable.
            Dim dr As DataRow = dgvServerLog.SelectedRows(i).DataBoundItem.Row
            ' The stored data is URL-decoded, and "||" separators become line breaks, so "a||b"
            ' shows as two lines.
            Dim sData = URLDecode(dr.Item("data")).Replace("||", vbCrLf)
            Dim sText = ""
            sText &= GetLocalizedResource("frmMain_9497_Type_") & dr.Item("type") & vbCrLf
            sText &= GetLocalizedResource("frmMain_9498_Time_") & dr.Item("timestamp") & vbCrLf
            sText &= GetLocalizedResource("frmMain_9499_Data_") & vbCrLf & sData & vbCrLf
            rtbServerLogData.Text &= sText
            If i < dgvServerLog.SelectedRows.Count - 1 Then
                rtbServerLogData.Text &= vbCrLf
            End If
        Next
    End Sub

#End Region

#End Region

#Region "Activity History"

    Private Sub cboAHMaxRecords_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        If m_bLoadingForm Then Return
        ' Changing the row limit reruns the search right away.
        SearchActivityHistory()
    End Sub
#End Region

#Region "Server Log"
    Private Sub chkLogStartDate_CheckedChanged(sender As System.Object, e As System.EventArgs)
        If m_bLoadingForm Then Return
        ' The log is refreshed first, then the checkbox state is saved to My.Settings so it is
        ' restored on the next run.
        RefreshServerLog()
        My.Settings.ServerLogStartDateEnabled = chkLogStartDate.Checked
        My.Settings.Save()
    End Sub
    Private Sub chkLogEndDate_CheckedChanged(sender As System.Object, e As System.EventArgs)
        If m_bLoadingForm Then Return
        ' Same as the start-date handler, for the end-date checkbox.
        RefreshServerLog()
        My.Settings.ServerLogEndDateEnabled = chkLogEndDate.Checked
        My.Settings.Save()
    End Sub
    Private Sub btnSearchGo_Click(sender As System.Object, e As System.EventArgs)
        RefreshServerLog()
        ' Selection is cleared after the refresh, so no row stays selected from before.
        dgvServerLog.ClearSelection()
    End Sub
    Private Sub btnSearchClr_Click(sender As System.Object, e As System.EventArgs)
        ' Clears the search text and the header-cell filters before refreshing, so the log reloads
        ' without filters.
        txtSearch.Text = ""
        RemoveHeaderCellFilters()
        RefreshServerLog()
        dgvServerLog.ClearSelection()
    End Sub
#End Region

End Class
