' Builds SQL and gathers recipients for the reporting, muster and alert features of the services
' host, and drives the report engine held in g_xpr. Report setup resolves default report script
' paths through GetDefaultReportsSettings and passes them, with the global connection string, to
' g_xpr. EmailFinishedMuster later uses that same g_xpr to load, run and email a muster report.
' The alert helpers read cell numbers from users and email addresses from logins, filtered by the
' flag column for an alert source type, and the SMS path sends to each number through a Twilio
' client. Several queries branch on g_iConnType to emit SQLite or SQL Server syntax.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Math
Imports System.Text
Imports Certes
Imports Certes.Acme.Resource
Imports Microsoft.Diagnostics.Runtime
Imports ProDotNetZip
Imports Ralvaria.Alerts
Imports Ralvaria.Alerts.modAlerts
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Email
Imports Ralvaria.Encryption
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Models.modPictures
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Utilities.modGeneral
Imports XPressEntryServicesHost.modXpressEntry.AppUserAccessType
Imports XPressReports
Imports System.Messaging
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel
Imports System.ServiceModel
Imports Ralvaria.RFID
Imports Ralvaria.ScheduleTimer
Imports XPressEntry
Imports XPressReportsBackend
Imports Twilio.Types

Partial Public Module modXpressEntry

    ''' <summary>
    ''' Joins one GetLastUpdatedCondensedSQL fragment per table into a single SELECT column list and
    ''' runs it on the caller's connection and transaction, with errors passed through sErr. Two
    ''' entries give the helper an extra third argument, which is handled inside that helper.
    ''' </summary>
    Public Function GetUpdatedAtForAllTables(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As DataTable
        Dim sSQL As String = "SELECT " +
                             GetLastUpdatedCondensedSQL("readers", "updated_at") +
                             GetLastUpdatedCondensedSQL("reader_profiles", "updated_at") +
                             GetLastUpdatedCondensedSQL("user_profiles", "updated_at", "roles") +
                             GetLastUpdatedCondensedSQL("doors", "updated_at") +
                             GetLastUpdatedCondensedSQL("companies", "updated_at") +
                             GetLastUpdatedCondensedSQL("fingerprints", "updated_at") +
                             GetLastUpdatedCondensedSQL("groups", "updated_at") +
                             GetLastUpdatedCondensedSQL("groups_zones", "updated_at") +
                             GetLastUpdatedCondensedSQL("users_zones", "updated_at") +
                             GetLastUpdatedCondensedSQL("zones", "updated_at") +
                             GetLastUpdatedCondensedSQL("users", "updated_at") +
                             GetLastUpdatedCondensedSQL("user_occupancy", "updated_at", "users_last_zone") +
                             GetLastUpdatedCondensedSQL("messages", "updated_at") +
                             GetLastUpdatedCondensedSQL("muster_activities", "updated_at") +
                             GetLastUpdatedCondensedSQL("musters", "updated_at") +
                             GetLastUpdatedCondensedSQL("muster_sites", "updated_at") +
                             GetLastUpdatedCondensedSQL("muster_sites_muster_to_zones", "updated_at") +
                             GetLastUpdatedCondensedSQL("muster_sites_monitored_zones", "updated_at") +
                             GetLastUpdatedCondensedSQL("badges", "updated_at") +
                             GetLastUpdatedCondensedSQL("groups_users", "updated_at") +
                             GetLastUpdatedCondensedSQL("timezones", "updated_at") +
                             GetLastUpdatedCondensedSQL("timezone_intervals", "updated_at") +
                             GetLastUpdatedCondensedSQL("timezones_users", "updated_at") +
                             GetLastUpdatedCondensedSQL("groups_readers", "updated_at") +
                             GetLastUpdatedCondensedSQL("badge_types", "updated_at") +
                             GetLastUpdatedCondensedSQL("events", "updated_at") +
                             GetLastUpdatedCondensedSQL("events_users", "updated_at") +
                             GetLastUpdatedCondensedSQL("events_groups", "updated_at") +
                             GetLastUpdatedCondensedSQL("events_companies", "updated_at") +
                             GetLastUpdatedCondensedSQL("events_zones", "updated_at") +
                             GetLastUpdatedCondensedSQL("event_activities", "updated_at") +
                             GetLastUpdatedCondensedSQL("holidays", "updated_at") +
                             GetLastUpdatedCondensedSQL("groups_holidays", "updated_at") +
                             GetLastUpdatedCondensedSQL("timezone_dates", "updated_at") +
                             GetLastUpdatedCondensedSQL("activity_form_fields", "updated_at") +
                             GetLastUpdatedCondensedSQL("watch_lists", "updated_at") +
                             GetLastUpdatedCondensedSQL("udfs", "updated_at") +
                             GetLastUpdatedCondensedSQL("users_udfs", "updated_at") +
                             GetLastUpdatedCondensedSQL("badge_layouts", "updated_at") +
                             GetLastUpdatedCondensedSQL("maps", "updated_at") +
                             GetLastUpdatedCondensedSQL("map_views", "updated_at") +
                             GetLastUpdatedCondensedSQL("map_view_objects", "updated_at") +
                             GetLastUpdatedCondensedSQL("map_view_summaries", "updated_at") +
                             GetLastUpdatedCondensedSQL("reader_locations", "updated_at") +
                             GetLastUpdatedCondensedSQL("logins_ntids", "updated_at") +
                             GetLastUpdatedCondensedSQL("user_access_count", "updated_at") +
                             GetLastUpdatedCondensedSQL("validation_messages", "updated_at")

        ' Vehicle columns are added only when EnableVehicles is set, so they are missing from the
        ' result otherwise and readers must check the same setting first.
        If g_Settings.EnableVehicles Then
            sSQL &= GetLastUpdatedCondensedSQL("vehicles", "updated_at") +
                    GetLastUpdatedCondensedSQL("vehicle_types", "updated_at") +
                    GetLastUpdatedCondensedSQL("users_vehicle_types", "updated_at")
        End If

        ' The fragments are joined without separators and the last trailing comma is trimmed here,
        ' so each fragment must end in a comma for the statement to be valid.
        sSQL = sSQL.TrimEnd(",")

        Return modDatabase.GetDataTableBySQL(sSQL, conn, trans, sErr)
    End Function


    ''' <summary>
    ''' Walks the string with 1-based Mid. A '+' becomes a space, a '%' takes the next two
    ''' characters as hex through Val("&amp;h..") and Chr, and any other character is copied as is.
    ''' Example: "a%20b+c" reaches '%' at position 2, reads "20" (hex 20 = 32, a space) and jumps to
    ''' 'b', which gives "a b c".
    ''' </summary>
    Public Function URLDecode(ByVal StringToDecode As String) As String
        Dim TempAns As New StringBuilder
        Dim CurChr As Int32

        CurChr = 1

        ' The loop stops once the 1-based index passes the end. An empty or Nothing input has Len
        ' 0, so the function returns "" straight away.
        Do Until CurChr - 1 >= Len(StringToDecode)
            Select Case Mid(StringToDecode, CurChr, 1)
                Case "+"
                    TempAns.Append(" ")
                Case "%"
                    TempAns.Append(Chr(CInt(Val("&h" & Mid(StringToDecode, CurChr + 1, 2)))))
                    ' Skips the two hex digits. With the increment below, the index moves three
                    ' places past the '%'.
                    CurChr = CurChr + 2
                Case Else
                    TempAns.Append(Mid(StringToDecode, CurChr, 1))
            End Select
            CurChr = CurChr + 1
        Loop

        Return TempAns.ToString()
    End Function
    Public Sub StopXPressReportsServers()
        ' Shuts down the report engine only if one exists. Any exception from the shutdown is
        ' discarded, so the caller never sees it.
        If g_xpr IsNot Nothing Then
            Try
                'Stop XPressReportsClients
                g_xpr.ShutdownXPressReports()
            Catch ex As Exception

            End Try
        End If
    End Sub


    ''' <summary>
    ''' Default script paths sit in a Reports folder appended directly to the executable path. For
    ''' example, "C:\App\" with SQLite gives "C:\App\Reports\DefaultXPEReportsSQLite.sql", while SQL
    ''' Server picks the SQLServer script instead. bUpdateDefaultReportFile is never assigned here,
    ''' so it keeps the caller's value.
    ''' </summary>
    Public Sub GetDefaultReportsSettings(ByRef sDefRepFileName As String, ByRef sDefReportsFilesFileName As String, ByRef bUpdateDefaultReportFile As Boolean)
        Dim sTempPath As String = ""

        sTempPath = GetApplicationExecutablePath() + "Reports\"

        Dim sDefaultFileName As String = "DefaultXPEReportsSQLite.sql"

        If g_iConnType = modDatabase.DB_TYPES.SQLServer Then
            sDefaultFileName = "DefaultXPEReportsSQLServer.sql"
        End If

        sDefReportsFilesFileName = sTempPath + "DefaultXPEReportFiles.sql"
        ' A non-blank UpdatedDefaultReportFilesLocation setting replaces the computed report-files
        ' script path as a whole.
        If Not String.IsNullOrWhiteSpace(g_Settings.UpdatedDefaultReportFilesLocation) Then
            sDefReportsFilesFileName = g_Settings.UpdatedDefaultReportFilesLocation
        End If
        sTempPath = sTempPath & sDefaultFileName

        sDefRepFileName = sTempPath

        ' In the same way, a non-blank UpdatedDefaultReportLocation replaces the dialect-specific
        ' report script path.
        If Not String.IsNullOrWhiteSpace(g_Settings.UpdatedDefaultReportLocation) Then
            sDefRepFileName = g_Settings.UpdatedDefaultReportLocation
        End If

    End Sub


    Public Sub InitializeXPressReportsForXPE(bClient As Boolean)
        ' sErr starts as "Not Supported", and that text is what gets logged if the engine returns
        ' False without setting its own message.
        Dim sErr As String = "Not Supported"
        Dim sConn As String = modDatabase.g_sConn
        Dim sConnTypeString As String = "System.Data.SQLite"
        ' The provider invariant name follows the global connection type. The same connection
        ' string and provider name are passed twice to InitializeXPressReports.
        If g_iConnType = modDatabase.DB_TYPES.SQLServer Then
            sConnTypeString = "System.Data.SqlClient"
        End If

        Dim bUpdateDefaultReportFile As Boolean = False
        Dim sDefRepFileName As String = ""
        Dim sDefReportsFilesFileName As String = ""

        GetDefaultReportsSettings(sDefRepFileName, sDefReportsFilesFileName, bUpdateDefaultReportFile)

        ' In client mode both script paths are blanked after being resolved, so the engine
        ' receives no default script paths.
        If bClient Then
            sDefRepFileName = ""
            sDefReportsFilesFileName = ""
        End If


        ' Failures are logged, not thrown. If g_xpr is Nothing, the resulting exception is caught
        ' and logged here as well.
        Try
            If Not g_xpr.InitializeXPressReports(modDatabase.g_sConn, sConnTypeString, modDatabase.g_sConn,
                                                 sConnTypeString, False, bUpdateDefaultReportFile,
                                                 sDefRepFileName, sDefReportsFilesFileName, My.Settings.SelectedAppCulture, sErr) Then
                AddToAppSpecificDatabaseLog("Error setting up XPressReports:" + sErr, LOG_TYPE.ERR, LOG_SOURCE.SERVER)
            End If
        Catch ex As Exception
            AddToAppSpecificDatabaseLog("Error setting up XPressReports:" + GetExceptionText(ex, 25), LOG_TYPE.ERR, LOG_SOURCE.SERVER)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the recipient list and, when it is not blank, runs the configured muster report for
    ''' iMusterID, saves it as a temp PDF, emails it and deletes the file. Every failure is logged
    ''' against the muster ID rather than raised.
    ''' </summary>
    Public Sub EmailFinishedMuster(iMusterID As Integer, iMusterSiteID As Integer)
        Dim sErr As String = ""

        Dim sMusterAdminEmails As String = g_Settings.MusterEmails

        ' Global muster recipients count only when EnableMusterEmails is set. Site recipients
        ' below are added either way.
        If Not g_Settings.EnableMusterEmails Then
            sMusterAdminEmails = ""
        End If

        Try

            Dim sMusterSiteAdminEmials As String = GetFieldFromID(iMusterSiteID, "muster_sites", "admin_emails", "", Nothing, Nothing, "id", "", True)
            ' Site admin_emails are appended with a comma. Global "a@x" plus site "b@y" gives
            ' "a@x,b@y", and with global emails disabled only "b@y" remains.
            If Not String.IsNullOrWhiteSpace(sMusterSiteAdminEmials) Then
                If Not String.IsNullOrWhiteSpace(sMusterAdminEmails) Then sMusterAdminEmails += ","
                sMusterAdminEmails += sMusterSiteAdminEmials
            End If

            If Not String.IsNullOrWhiteSpace(sMusterAdminEmails) Then

                Dim sReportName As String = g_Settings.MusterReportName
                ' An empty MusterReportName setting falls back to the report named "Past Muster".
                If String.IsNullOrEmpty(sReportName) Then sReportName = "Past Muster"
                'Get past muster report, load it,  set muster to particular muster id, run on server directly, send to recipients.
                Dim riReportInfo As ReportInformation = g_xpr.LoadReportByName(sReportName, "")
                If riReportInfo Is Nothing Then
                    AddToAppSpecificDatabaseLog("Error Generating Muster Report: " & vbCrLf & "Muster ID: " & vbCrLf & CType(iMusterID, String) & "COULD NOT FIND MUSTER REPORT", LOG_TYPE.ERR, LOG_SOURCE.SERVER)
                    Exit Sub
                End If

                Dim rvReportValues As XPRReportValues = riReportInfo.BuildDefaultReportValues()

                ' Only the first filter whose name contains "muster" (case-insensitive) receives
                ' the muster ID. Any later matching filters keep their default values.
                For Each fdItem As XPRFilter In rvReportValues.lstFilterDatas
                    If fdItem.name.ToLower().Contains("muster") Then
                        fdItem.sValue = CType(iMusterID, String)
                        Exit For
                    End If
                Next

                If g_xpr Is Nothing Then Exit Sub

                Dim sRepName As String = g_xpr.BuildDefaultReportName("Finished Muster")
                ' The file name comes from BuildDefaultReportName plus ".pdf" in the temp folder.
                ' An existing file with the same name is deleted before the new bytes are written.
                Dim sFileSaveLoc As String = Path.GetTempPath() & sRepName & ".pdf"
                Dim myResults As Byte() = Nothing
                ' In File mode the generated report bytes come back through myResults, and
                ' ByteArrayToFile writes them to the temp path that is then attached.
                If g_xpr.GenerateReport(riReportInfo, rvReportValues, GenerationModes.File, myResults, "", False, sErr) Then
                    If File.Exists(sFileSaveLoc) Then File.Delete(sFileSaveLoc)
                    ByteArrayToFile(sFileSaveLoc, myResults, False, 0L)

                    If Not g_xpr.SendEmailReport(sMusterAdminEmails, sRepName, "A Muster Event has finished. See attached report.", sFileSaveLoc, False, sErr) Then
                        AddToAppSpecificDatabaseLog("Error Sending Finishing Muster Email: " & sErr & " Muster ID: " & CType(iMusterID, String), LOG_TYPE.ERR, LOG_SOURCE.SERVER)
                    End If
                    ' The temp PDF is deleted whether or not the email was sent.
                    File.Delete(sFileSaveLoc)
                Else
                    AddToAppSpecificDatabaseLog("Error Generating Finished Muster Report: " & sErr & " Muster ID: " & CType(iMusterID, String), LOG_TYPE.ERR, LOG_SOURCE.SERVER)
                End If


            End If
        Catch ex As Exception
            AddToAppSpecificDatabaseLog("Error Generating Muster Report: " & vbCrLf & "Muster ID: " & vbCrLf & CType(iMusterID, String) & GetExceptionText(ex, 25), LOG_TYPE.ERR, LOG_SOURCE.SERVER)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the site's set_to_original_zone_on_finish flag. It returns False when the site id is 0
    ''' or less, when no row is found, or when the column is NULL.
    ''' </summary>
    Public Function GetMusterSiteResetToOriginalZone(iMusterSite As Integer, conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        Dim bRet As Boolean = False
        If iMusterSite > 0 Then
            Dim dt As DataTable = modDatabase.GetDataTableBySQL("SELECT set_to_original_zone_on_finish from muster_sites where id=" & iMusterSite, conn, trans, sErr)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("set_to_original_zone_on_finish")) Then
                bRet = CType(dt.Rows(0)("set_to_original_zone_on_finish"), Boolean)
            End If
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Returns zone ids as a parenthesised list for an IN clause. Zones 3 and 7 give "(3,7)". It
    ''' returns the bare sentinel "-1" when bAll is set, when the site id is below 1, or when the
    ''' query returns no table, so callers must tell that apart from a list.
    ''' </summary>
    Public Function GetMusterFilterZones(bAll As Boolean, iMusterSite As Integer, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As String
        Dim sRet As String = ""
        Dim dtZones As DataTable = Nothing
        If iMusterSite > 0 Then
            dtZones = modDatabase.GetDataTableBySQL("SELECT zone_id FROM muster_sites_monitored_zones WHERE deleted_at IS NULL AND muster_site_id =" & iMusterSite, conn, trans, sErr)
        End If
        ' A site id below 1 never runs the query, so dtZones is still Nothing and this branch is
        ' taken.
        If iMusterSite < 1 OrElse bAll OrElse dtZones Is Nothing Then
            sRet = "-1"
        Else
            Dim sb As New StringBuilder
            If dtZones.Rows.Count > 0 Then
                sb.Append("(")
                For Each dr As DataRow In dtZones.Rows
                    sb.Append(Ralvaria.Utilities.modGeneral.NullToString(dr("zone_id"))).Append(",")
                Next
                ' Each id is followed by a comma, so the last comma is removed before the closing
                ' parenthesis.
                sb.Remove(sb.Length - 1, 1) 'Remove last comma
                sb.Append(")")

            End If
            sRet = sb.ToString()
        End If
        ' A site with no monitored zones leaves the builder empty, and "(-1)" is returned so that
        ' an IN clause built from it stays syntactically valid.
        If sRet = "" Then sRet = "(-1)"
        Return sRet
    End Function



    ''' <summary>
    ''' Builds a dialect-specific query that joins each muster activity to its user, picture,
    ''' reader, start and end zones and company. The user and zone column headers come from the
    ''' NCUser and NCZone settings. For other connection types it returns "".
    ''' </summary>
    Public Function GetMusterActivitySQL(sWhere As String, dMoreRecentThan As Date, iRecordLimit As Integer, iMusterSiteID As Integer, Optional bShowImages As Boolean = False) As String

        ' Deleted activities are always excluded. A site id above 0 also limits rows to that site,
        ' for example " AND ma.muster_site_id = 4 ".
        Dim sWhereMS As String = " ma.deleted_at IS NULL "

        If iMusterSiteID > 0 Then
            sWhereMS &= String.Format(" AND ma.muster_site_id = {0} ", iMusterSiteID)
        End If


        Dim sSQL As String = ""

        ' In the SQLite form the picture is cast to BLOB, the time cutoff goes through datetime()
        ' with second precision, and LIMIT 0,n caps the rows.
        If g_iConnType = modDatabase.DB_TYPES.SQLite Then
            ' The name is "last, first" plus " mi" when a middle initial exists. "Smith", "John",
            ' "A" gives "Smith, John A", and a blank or NULL mi gives "Smith, John".
            sSQL = "SELECT ma.id as ba_id, ma.badge_no, CAST(pictures.tiny AS BLOB) as tiny, u.id, " &
                   "last_name  || ', ' || first_name || " &
                   "CASE " &
                   "WHEN (mi='' or mi IS NULL) THEN '' " &
                   "WHEN mi != '' THEN ' ' || mi " &
                   "END " &
                   "AS '" + g_Settings.NCUser + "', " &
                   "readers.name as Reader, " &
                   "zs.name as 'Start " + g_Settings.NCZone + "', " &
                   "ze.name as 'End " + g_Settings.NCZone + "', " &
                   "c.name as 'Company', " &
                   "ma.timestamp as timestamp " &
                   "FROM muster_activities ma " &
                   "LEFT JOIN users u ON ma.user_id=u.id " &
                   "LEFT JOIN pictures ON u.picture_id=pictures.id " &
                   "LEFT JOIN readers ON ma.reader_id=readers.id " &
                   "LEFT JOIN zones zs ON ma.zone_start_id=zs.id " &
                   "LEFT JOIN zones ze ON ma.zone_end_id=ze.id " &
                   "LEFT JOIN companies c ON u.company_id=c.id " &
                   IIf(Len(sWhere) = 0, "WHERE", sWhere & " AND") &
                   sWhereMS &
                   " AND" &
                   " timestamp >= datetime('" & dMoreRecentThan.ToString("yyyy-MM-dd HH:mm:ss") & "')" &
                   " ORDER BY timestamp DESC LIMIT 0," & iRecordLimit
        ElseIf g_iConnType = modDatabase.DB_TYPES.SQLServer Then
            ' The SQL Server form caps rows with TOP n and compares against a
            ' millisecond-precision timestamp literal instead of datetime().
            sSQL = "SELECT TOP " & iRecordLimit & " ma.id as ba_id, ma.badge_no, pictures.tiny as tiny, " &
                   "u.id, " &
                   "last_name  + ', ' + first_name + " &
                   "CASE " &
                   "WHEN (mi='' or mi IS NULL) THEN '' " &
                   "WHEN mi != '' THEN ' ' + mi " &
                   "END " &
                   "AS '" + g_Settings.NCUser + "', " &
                   "readers.name as Reader, " &
                   "zs.name as 'Start " + g_Settings.NCZone + "', " &
                   "ze.name as 'End " + g_Settings.NCZone + "', " &
                   "c.name as 'Company', ma.timestamp as timestamp " &
                   " FROM muster_activities ma" &
                   " LEFT JOIN users u ON ma.user_id=u.id" &
                   " LEFT JOIN pictures ON u.picture_id=pictures.id" &
                   " LEFT JOIN readers ON ma.reader_id=readers.id" &
                   " LEFT JOIN zones zs ON ma.zone_start_id=zs.id" &
                   " LEFT JOIN zones ze ON ma.zone_end_id=ze.id" &
                   " LEFT JOIN companies c ON u.company_id=c.id " &
                   IIf(Len(sWhere) = 0, " WHERE", sWhere & " AND") &
                   sWhereMS &
                   " AND " &
                   " ma.timestamp >= '" & dMoreRecentThan.ToString("yyyy-MM-dd HH:mm:ss.fff").ToString() & "' " &
                   " ORDER BY timestamp DESC"
        End If


        Return sSQL
    End Function

    ''' <summary>
    ''' Returns Nothing for alert type -1 and when the query gives no rows, never an empty list.
    ''' SendSMSAlertToGroup treats Nothing as having no users to alert.
    ''' </summary>
    Public Function GetAdminPhoneNumbers(iAlertType As ALERT_SOURCE_TYPES) As List(Of String)
        If iAlertType = -1 Then
            Return Nothing
        End If

        Dim sAlertCheck As String = ""
        ' Each supported alert source maps to its own users flag column, and only rows with that
        ' flag set are returned.
        If iAlertType = ALERT_SOURCE_TYPES.DATA_MANAGER Then   'data manager alert
            sAlertCheck = "alerts_on_data_manager <> 0"
        ElseIf iAlertType = ALERT_SOURCE_TYPES.MUSTER Then   'muster alerts
            sAlertCheck = "alerts_on_muster <> 0"
        ElseIf iAlertType = ALERT_SOURCE_TYPES.ACTIVITY_RDR Then
            sAlertCheck = "alerts_on_rfid <> 0"
        ElseIf iAlertType = ALERT_SOURCE_TYPES.PANIC Then
            sAlertCheck = "alerts_on_panic <> 0"
        End If

        ' Only non-deleted users with a non-blank cell number are selected.
        Dim sSQLPhoneNums As String = "SELECT telephone_cell FROM users WHERE (deleted_at Is NULL) And (TRIM(telephone_cell) <> '') AND (telephone_cell IS NOT NULL) AND " & sAlertCheck
        Dim dtGetAdminNumbers As DataTable = Nothing
        Dim liPhoneNumbers As List(Of String) = Nothing

        Dim sRet As String = ""


        dtGetAdminNumbers = modDatabase.GetDataTableBySQL(sSQLPhoneNums, Nothing, Nothing, sRet)
        If dtGetAdminNumbers IsNot Nothing AndAlso dtGetAdminNumbers.Rows.Count > 0 Then
            liPhoneNumbers = New List(Of String)
            For Each dr As DataRow In dtGetAdminNumbers.Rows
                liPhoneNumbers.Add(NullToString(dr("telephone_cell")))
            Next
        End If

        Return liPhoneNumbers


    End Function

    ''' <summary>
    ''' A single Twilio client built from the settings is reused for every number. The text is the
    ''' alert name, a line break and its description.
    ''' </summary>
    Private Function SendSMSAlertToGroup(lsUsers As List(Of String), aData As AlertData, ByRef sErr As String) As Boolean
        Dim bRet As Boolean = False

        ' A Nothing list fails with a message. An empty but non-Nothing list skips the loop and
        ' returns False with sErr left unchanged.
        If lsUsers Is Nothing Then
            sErr = "No Users set to alert"
            Return False
        End If

        Dim client = New Twilio.TwilioRestClient(g_Settings.TwilioAccountID, g_Settings.TwilioAuthentication)

        ' Each failed send is logged and the loop goes on. The value returned is the result of the
        ' last send, so with three numbers where only the second fails, True is returned and one
        ' failure is logged.
        For Each uAdmin As String In lsUsers
            bRet = modTwilio.SendTextMessage(uAdmin, aData.name & vbCrLf & aData.description, g_Settings.TwilioPhoneNumber, client, sErr)
            If Not bRet Then
                AddToAppSpecificDatabaseLog("Failed To Send Alert. " & vbCrLf &
                                            "Admin Phone Number: " & uAdmin & vbCrLf &
                                            "Message: " & aData.name + ": " + aData.description & vbCrLf &
                                            "Error: " & sErr, LOG_TYPE.ERR, LOG_SOURCE.ALL)
            End If
        Next

        Return bRet
    End Function
    'Gets emails for alerts and fills the list with the KEY being the LOGIN ID and the VALUE being their email
    Public Sub GetAdminEmails(iAlertType As ALERT_SOURCE_TYPES, ByRef liLoginsToEmail As List(Of KeyValuePair(Of Integer, String)))
        Dim sAlertCheck As String = ""

        ' Alert type -1 adds no flag condition, so every non-deleted login with a non-blank email
        ' is returned.
        If iAlertType <> -1 Then
            If iAlertType = ALERT_SOURCE_TYPES.DATA_MANAGER Then   'data manager alert
                sAlertCheck = "(alerts_on_data_manager <> 0)"
            ElseIf iAlertType = ALERT_SOURCE_TYPES.MUSTER Then   'muster alerts
                sAlertCheck = "(alerts_on_muster <> 0)"
            ElseIf iAlertType = ALERT_SOURCE_TYPES.ACTIVITY_RDR Then
                sAlertCheck = "(alerts_on_rfid <> 0)"
            ElseIf iAlertType = ALERT_SOURCE_TYPES.PANIC Then
                sAlertCheck = "(alerts_on_panic <> 0)"
            End If
        End If


        Dim sSQLPhoneNums As String = "SELECT email, id FROM logins WHERE email is not null AND (TRIM(email) <> '') AND (deleted_at IS NULL)" & If(sAlertCheck = "", "", " AND " & sAlertCheck)

        Dim dtGetAdminNumbers As DataTable = Nothing

        Dim sRet As String = ""

        dtGetAdminNumbers = modDatabase.GetDataTableBySQL(sSQLPhoneNums, Nothing, Nothing, sRet)
        ' Results are appended to the caller's list without clearing it first. If that list is
        ' Nothing, the query still runs but nothing is recorded.
        If dtGetAdminNumbers IsNot Nothing AndAlso dtGetAdminNumbers.Rows.Count > 0 Then
            For Each dr As DataRow In dtGetAdminNumbers.Rows
                Dim sAddress As String = NullToString(dr("email"))
                ' Addresses that fail EmailAddressCheck are skipped. A NULL login id is stored as
                ' -1.
                If Ralvaria.Email.MailBeeLists.EmailAddressCheck(sAddress) Then
                    Dim pCurrentPair As New KeyValuePair(Of Integer, String)(NullToInteger(dr("id"), -1), sAddress)
                    If liLoginsToEmail IsNot Nothing Then liLoginsToEmail.Add(pCurrentPair)
                End If
            Next
        End If
    End Sub

    Private Function SendPopUpAlertsToUI(aData As AlertData, ByRef sErr As String) As Boolean
        sErr = "Failed To Send Pop Up Alert. " & vbCrLf &
               "Message: " & aData.name + ": " + aData.description & vbCrLf &
               "Error: " & "Pop up Alerts not implemented"

        Return False
    End Function


End Module
