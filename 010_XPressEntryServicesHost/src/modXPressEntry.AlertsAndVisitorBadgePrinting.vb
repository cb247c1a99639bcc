' Turns alert records into notifications and marks the handled ones acknowledged, looks up users
' by badge number, and prints visitor badges on the printer tied to a door. ProcessAlert routes
' each alert by its source type to email, SMS and pop-up delivery, using the notification type set
' in g_Settings, then flags the delivered and no-notification alerts as acknowledged in one
' transaction. DispatchVisitorBadgePrinting reads a door's stored printer settings, turns them
' back into PageSettings with DeSerializePrinterSettings, picks the badge layout and query, and
' hands the print to an XPEBadgePrinter kept in lstBadgePrinters. AddToAppSpecificDatabaseLog is
' the logging path for all of these and filters messages by the per-source log levels in
' g_Settings.
Imports System.Data.Common
Imports System.Drawing.Printing
Imports Ralvaria.Alerts
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging

Partial Public Module modXpressEntry

    Private _aesCipher As Ralvaria.Encryption.cAES256

    'Declare global settings object

#Region "Local Settings/Members"
#End Region

#Region "General Processing"

    ''' <summary>
    ''' Delivers one batch of alerts in four stages: sort into channel lists, queue emails, send SMS
    ''' and pop-ups, then acknowledge. Every exception is logged here and never reaches the caller,
    ''' so a failing batch is left unacknowledged and nothing is rethrown.
    ''' </summary>
    Public Sub ProcessAlert(lstAlert As List(Of AlertData), iQueueCount As Integer)

        Try
            If (lstAlert IsNot Nothing) AndAlso lstAlert.Count > 0 Then
                Dim sError As String = ""


                Dim lstEmail As New List(Of AlertData)
                Dim lstSMS As New List(Of AlertData)
                Dim lstPopUp As New List(Of AlertData)
                Dim lstAcknowledge As New List(Of AlertData)

                'Loop through all alerts and sort them by the notification method configured for their source
                'Alerts without any notification method are acknowledged immediately
                Dim bDataManagerError As Boolean = False
                ' These flags record which source types occur in the batch, so the admin emails
                ' and phone numbers are fetched once per type and only for types that are present.
                Dim bMusterError As Boolean = False
                Dim bRFIDError As Boolean = False
                Dim bPanic As Boolean = False

                ' Declared outside the loop, so an alert whose source type matches no case keeps
                ' the type chosen for the alert before it; the starting -1 matches no notification
                ' value and puts an alert in no list.
                Dim iAlertType As Integer = -1
                ' One alert can land in several lists: atAllAlerts goes to email, SMS and pop-up;
                ' atPanic goes to email and SMS but not pop-up; the combined types go to their two
                ' channels; atNone goes straight to acknowledgement.
                For Each oAlert In lstAlert
                    Select Case oAlert.alert_source_type
                        Case modAlerts.ALERT_SOURCE_TYPES.altDesktop
                            iAlertType = g_Settings.AlertTypeOnRFIDError
                            bRFIDError = True
                        Case modAlerts.ALERT_SOURCE_TYPES.altHandheld
                            iAlertType = g_Settings.AlertTypeOnMuster
                            bMusterError = True
                        Case modAlerts.ALERT_SOURCE_TYPES.altDataManager
                            iAlertType = g_Settings.AlertTypeOnDataManagerError
                            bDataManagerError = True
                        Case modAlerts.ALERT_SOURCE_TYPES.altPanic
                            iAlertType = g_Settings.AlertTypeOnPanic
                            bPanic = True
                    End Select

                    'Add all email reuqested 
                    If iAlertType = modAlerts.ALERT_NOTIFICATIONS.atEmailOnly Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atEmailAndPopUpAlerts Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atPanic Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atAllAlerts Then
                        lstEmail.Add(oAlert)
                    End If

                    'Add all sms requested 
                    If iAlertType = modAlerts.ALERT_NOTIFICATIONS.atSmsOnly Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atSMSAndPopUpAlerts Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atPanic Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atAllAlerts Then
                        lstSMS.Add(oAlert)
                    End If

                    'Add all popups
                    If iAlertType = modAlerts.ALERT_NOTIFICATIONS.atPopupOnly Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atSMSAndPopUpAlerts Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atEmailAndPopUpAlerts Or iAlertType = modAlerts.ALERT_NOTIFICATIONS.atAllAlerts Then
                        lstPopUp.Add(oAlert)
                    End If

                    'Add items that don't need any further processing
                    If iAlertType = modAlerts.ALERT_NOTIFICATIONS.atNone Then
                        lstAcknowledge.Add(oAlert)
                    End If
                Next


                ' This one flag carries the outcome of the email, SMS, pop-up and acknowledge
                ' steps in turn, and each step sets it before reading it.
                Dim bEmailSent As Boolean = False

                'Add items to EmailAlerts Queue
                If lstEmail.Count > 0 Then
                    Dim lstMasterAdminEmails As New List(Of KeyValuePair(Of Integer, String))
                    Dim lstsDesktopAdminEmails As New List(Of KeyValuePair(Of Integer, String))
                    Dim lstHandheldAdminEmails As New List(Of KeyValuePair(Of Integer, String))
                    Dim lstPanicAdminEmails As New List(Of KeyValuePair(Of Integer, String))

                    'For each Error type get the list of email addresses to send to 
                    If bDataManagerError Then GetAdminEmails(modAlerts.ALERT_SOURCE_TYPES.altDataManager, lstMasterAdminEmails)
                    ' Handheld recipients are loaded into lstsDesktopAdminEmails and desktop
                    ' recipients into lstHandheldAdminEmails; the Select below reads them back
                    ' with the same pairing, so both places must change together.
                    If bMusterError Then GetAdminEmails(modAlerts.ALERT_SOURCE_TYPES.altHandheld, lstsDesktopAdminEmails)
                    If bRFIDError Then GetAdminEmails(modAlerts.ALERT_SOURCE_TYPES.altDesktop, lstHandheldAdminEmails)
                    If bPanic Then GetAdminEmails(modAlerts.ALERT_SOURCE_TYPES.altPanic, lstPanicAdminEmails)

                    ' Queuing an email counts as success, so the alert is acknowledged as soon as
                    ' it is queued, before any message is actually sent.
                    For Each oAlert As AlertData In lstEmail
                        Select Case oAlert.alert_source_type
                            Case modAlerts.ALERT_SOURCE_TYPES.altDataManager
                                'Add Master Alert to Queue
                                cEmailAlertQueue.AddtoEmailQueue(lstMasterAdminEmails, oAlert)
                                bEmailSent = True
                            Case modAlerts.ALERT_SOURCE_TYPES.altHandheld
                                'Add Muster Alert to Queue
                                cEmailAlertQueue.AddtoEmailQueue(lstsDesktopAdminEmails, oAlert)
                                bEmailSent = True
                            Case modAlerts.ALERT_SOURCE_TYPES.altDesktop
                                'Add RFID Error Alert to Queue
                                cEmailAlertQueue.AddtoEmailQueue(lstHandheldAdminEmails, oAlert)
                                bEmailSent = True
                            Case modAlerts.ALERT_SOURCE_TYPES.altPanic
                                'Add Panic Alert to Queue
                                cEmailAlertQueue.AddtoEmailQueue(lstPanicAdminEmails, oAlert)
                                bEmailSent = True
                        End Select


                        'If successful add to acknowledge list
                        If bEmailSent Then
                            lstAcknowledge.Add(oAlert)
                        Else
                            AddToAppSpecificDatabaseLog("Failed to email alert: " & sError, Logging.LOG_TYPE.ltError, LOG_SOURCE.lsUnknown)
                        End If
                    Next
                End If

                'Process SMS Alerts
                If lstSMS.Count > 0 Then
                    ' Each list stays Nothing unless its source type occurred in the batch; every
                    ' alert in lstSMS whose source matches a case has its list loaded because the
                    ' same flags drove both steps.
                    Dim arrMasterErrorAdmin As List(Of String) = Nothing, arrDesktopErrorAdmin As List(Of String) = Nothing, arrHandHeldErrorAdmin As List(Of String) = Nothing, arrPanicAdmin As List(Of String) = Nothing

                    If bDataManagerError Then arrMasterErrorAdmin = GetAdminPhoneNumbers(modAlerts.ALERT_SOURCE_TYPES.altDataManager)
                    If bMusterError Then arrDesktopErrorAdmin = GetAdminPhoneNumbers(modAlerts.ALERT_SOURCE_TYPES.altHandheld)
                    If bRFIDError Then arrHandHeldErrorAdmin = GetAdminPhoneNumbers(modAlerts.ALERT_SOURCE_TYPES.altDesktop)
                    If bPanic Then arrPanicAdmin = GetAdminPhoneNumbers(modAlerts.ALERT_SOURCE_TYPES.altPanic)

                    For Each oAlert As AlertData In lstSMS
                        Select Case oAlert.alert_source_type
                            Case modAlerts.ALERT_SOURCE_TYPES.altDataManager
                                'Send master alert sms 
                                bEmailSent = SendSMSAlertToGroup(arrMasterErrorAdmin, oAlert, sError)
                            Case modAlerts.ALERT_SOURCE_TYPES.altHandheld
                                'Send Muster alert sms 
                                bEmailSent = SendSMSAlertToGroup(arrDesktopErrorAdmin, oAlert, sError)
                            Case modAlerts.ALERT_SOURCE_TYPES.altDesktop
                                'Send alert sms
                                bEmailSent = SendSMSAlertToGroup(arrHandHeldErrorAdmin, oAlert, sError)
                            Case modAlerts.ALERT_SOURCE_TYPES.altPanic
                                'Send alert sms
                                bEmailSent = SendSMSAlertToGroup(arrPanicAdmin, oAlert, sError)
                        End Select

                        ' An alert delivered through several channels is added to lstAcknowledge
                        ' once per channel, so its row is later updated more than once with the
                        ' same values.
                        If bEmailSent Then
                            lstAcknowledge.Add(oAlert)
                        Else
                            'This log entry is purely informative so the failed SMS message can be troubleshot.
                            AddToAppSpecificDatabaseLog("Failed to send SMS alert: " & sError, Logging.LOG_TYPE.ltError, LOG_SOURCE.lsUnknown)
                        End If
                    Next

                End If

                'Process PopUp Alerts
                If lstPopUp.Count > 0 Then
                    ' Pop-ups are sent one at a time and a failure is only logged, so the loop
                    ' always goes on to the next alert.
                    For Each oAlert As AlertData In lstPopUp
                        bEmailSent = SendPopUpAlertsToUI(oAlert, sError)
                        If bEmailSent Then
                            lstAcknowledge.Add(oAlert)
                        Else
                            AddToAppSpecificDatabaseLog("Failed to send pop up alert: " & sError, Logging.LOG_TYPE.ltError, LOG_SOURCE.lsUnknown)
                        End If
                    Next

                End If

                'Acknowledge all processed alerts
                If lstAcknowledge.Count > 0 Then
                    ' All acknowledgements share one connection and one transaction, so they are
                    ' saved together or not at all.
                    Dim conn As DbConnection = Nothing
                    Dim trans As DbTransaction = Nothing
                    Dim iRecordsUpdated As Integer = 0
                    Try
                        conn = NewDBConnection(g_sConn, g_iConnType)
                        conn.Open()
                        trans = conn.BeginTransaction

                        Dim lstFields As New List(Of String)
                        Dim lstValues As New List(Of Object)
                        'Update fields
                        lstFields.Add("acknowledged_flags") : lstValues.Add(True)
                        ' Both fields get the same values for every alert: the flag is set to True
                        ' and updated_at gets one UTC timestamp taken before the loop.
                        lstFields.Add("updated_at") : lstValues.Add(XPressReports.HelperFunctions.UtcNowForDBInsert())
                        For Each ao As AlertData In lstAcknowledge
                            Dim iUpdated As Integer = -1
                            ' The id is placed straight into the WHERE text. A failed update is
                            ' logged and the loop goes on, so one bad row does not stop the
                            ' others.
                            bEmailSent = UpdateRecord(lstFields, lstValues, "alerts", g_sConn, "WHERE id = " & ao.id, iUpdated, conn, trans, sError, False)
                            iRecordsUpdated += iUpdated
                            If Not bEmailSent Then
                                'Add error to App Log - Not vital but should be
                                AddToAppSpecificDatabaseLog("Alert was not acknowledged.  Alert id = " & ao.id & " Error: " & sError, Logging.LOG_TYPE.ltError, LOG_SOURCE.lsUnknown)
                            End If
                        Next
                        ' The commit runs only when the summed count is positive. For example,
                        ' three alerts that each update one row give 3 and commit; if nothing was
                        ' updated, the transaction is disposed below without a commit.
                        If iRecordsUpdated > 0 Then trans.Commit()

                    Catch ex As Exception
                        sError = ex.Message
                        ' The rollback undoes every update made in this batch, including ones that
                        ' succeeded before the exception.
                        trans.Rollback()
                    Finally
                        ' Disposal runs on both success and failure, transaction first and then
                        ' connection, so no connection stays open after each batch.
                        If trans IsNot Nothing Then
                            trans.Dispose()
                            trans = Nothing
                        End If
                        If conn IsNot Nothing Then

                            If conn.State = ConnectionState.Open Then conn.Close()
                            conn.Dispose()
                            conn = Nothing
                        End If
                    End Try
                End If
            End If

        Catch ex As Exception

            ' The 25 sets how much exception detail GetExceptionText returns for the log entry.
            AddToAppSpecificDatabaseLog("Error in Alert Processing: " & GetExceptionText(ex, 25), Logging.LOG_TYPE.ltError, LOG_SOURCE.lsUnknown)
        End Try
    End Sub

    ''' <summary>
    ''' Returns culture-name and display-label pairs in a fixed order; the first item of each pair
    ''' is a culture name in the form CultureInfo accepts.
    ''' </summary>
    Public Function GetSupportedCultureNamesAndInfo() As List(Of KeyValuePair(Of String, String))
        Dim lst = New List(Of KeyValuePair(Of String, String)) From {
            New KeyValuePair(Of String, String)("en-US", "English (الإنكليزيةؑ)"),
            New KeyValuePair(Of String, String)("ar-SA", "Arabic (العربية)"),
            New KeyValuePair(Of String, String)("fr", "French"),
            New KeyValuePair(Of String, String)("es", "Spanish"),
            New KeyValuePair(Of String, String)("it-IT", "Italian(Italy)"),
            New KeyValuePair(Of String, String)("ja", "Japanese"),
            New KeyValuePair(Of String, String)("pt", "Portuguese"),
            New KeyValuePair(Of String, String)("de", "German"),
            New KeyValuePair(Of String, String)("zh", "Chinese")
        }

        Return lst
    End Function

    ''' <summary>
    ''' Returns the first matching row or Nothing. The optional connection and transaction let the
    ''' lookup run inside a caller's open transaction.
    ''' </summary>
    Public Function FindUserRowFromBadgeNumber(sInput As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As DataRow
        Dim sSQL As String

        ' All spaces are removed before matching, so "12 34" looks for badge_no '1234'.
        If sInput.Contains(" ") Then sInput = sInput.Replace(" ", "")

        ' Single quotes are doubled so the value stays inside its SQL string literal. Badges whose
        ' user is missing or deleted, and deleted badges, are filtered out here.
        sSQL = "SELECT users.id as id, users.*, CAST(pictures.thumbnail as BLOB) as picture, users.id as user_id, badges.id as badge_id, badges.invalid " & _
            "first_name, last_name, badges.invalid FROM badges LEFT JOIN users on badges.user_id = users.id " & _
        "LEFT JOIN pictures on pictures.id = users.picture_id " & _
        "WHERE users.deleted_at IS NULL and badges.deleted_at IS NULL " & _
        "AND (users.id is not null) AND (badges.badge_no = '" & sInput.Replace("'", "''") & "')"


        Dim sError As String = ""
        Dim oDr As DataRowCollection = GetDataRowsBySQL(sSQL, conn, trans, sError, -1)
        If oDr Is Nothing Then
            Return Nothing
        Else
            ' If several non-deleted badges share a number, only the first row returned is used.
            Return If(oDr.Count >= 1, oDr(0), Nothing)
        End If

    End Function

    ''' <summary>
    ''' Builds one "caption" : "caption&lt;index&gt;¾" pair per column, joined by commas. For
    ''' columns Name and Age the result is "Name" : "Name0¾","Age" : "Age1¾".
    ''' </summary>
    Public Function BuildHeaderString(dt As DataTable) As String
        Dim sHeaderText() As String
        ReDim sHeaderText(dt.Columns.Count - 1)
        Dim sHeaderRowText As String = String.Empty

        For k = 0 To dt.Columns.Count - 1
            sHeaderText(k) = dt.Columns(k).Caption
            sHeaderRowText = sHeaderRowText & """" & sHeaderText(k) & """ : " & """" & sHeaderText(k) & k.ToString & "¾"","
        Next
        ' Drops the comma after the last pair. The table needs at least one column: with none the
        ' string is empty, Substring gets a length of -1 and throws.
        sHeaderRowText = sHeaderRowText.Substring(0, sHeaderRowText.Length - 1)

        Return sHeaderRowText
    End Function

    ''' <summary>
    ''' Serializes any XmlSerializer-compatible object to an XML string. Every exception is
    ''' swallowed, so a failure returns whatever text was written before it, which may be empty.
    ''' </summary>
    Function SerializePrintObject(Of T)(ps As T) As String
        Dim sb = New Text.StringBuilder
        Try
            Dim xmlSZ = New System.Xml.Serialization.XmlSerializer(GetType(T))
            Using sw = New IO.StringWriter(sb)
                xmlSZ.Serialize(sw, ps)
            End Using
        Catch ee As Exception

        End Try

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Reverses SerializePrintObject. Null or empty input, and any deserialization exception,
    ''' return the default of T, which is Nothing for reference types such as PageSettings.
    ''' </summary>
    Function DeSerializePrinterSettings(Of T)(psSerialized As String) As T
        Dim oResponse As T = Nothing
        Dim sRet As String = psSerialized
        Try
            If Not String.IsNullOrEmpty(sRet) Then
                Dim xmlSZ = New System.Xml.Serialization.XmlSerializer(GetType(T))
                Using sr = New IO.StringReader(sRet)
                    oResponse = CType(xmlSZ.Deserialize(sr), T)
                End Using
            End If
        Catch ee As Exception

        End Try
        Return oResponse
    End Function

    ''' <summary>
    ''' An iBadgeID or iDoorID of -1 is treated as "nothing to print" and returns at once. Every
    ''' failure is logged and ends the call without an exception.
    ''' </summary>
    Public Sub DispatchVisitorBadgePrinting(iBadgeID As Integer, iDoorID As Integer, conn As DbConnection, trans As DbTransaction)

        If iBadgeID = -1 Or iDoorID = -1 Then Exit Sub

        Try
            Dim sSQL As String = ""
            Dim sSerializedPrinterSettings As String = ""

            Dim dtPrinterSettings As DataTable = Nothing

            Try
                ' The printer is found through the door's printer_id. This query is not given the
                ' caller's connection and transaction, unlike the layout query below.
                sSQL = "SELECT badge_printers.* from doors inner join badge_printers on badge_printers.id = doors.printer_id " & _
                          "WHERE doors.id=" & iDoorID : Dim sError = ""
                dtPrinterSettings = GetDataTableBySQL(sSQL, Nothing, Nothing, sError)

                If dtPrinterSettings Is Nothing OrElse dtPrinterSettings.Rows.Count = 0 Then
                    AddToAppSpecificDatabaseLog("Error getting badge printer settings for door: " & iDoorID, Logging.LOG_TYPE.ltError, Logging.LOG_SOURCE.lsService)
                    Exit Sub
                End If
                AddToAppSpecificDatabaseLog("Printing to " & NullToString(dtPrinterSettings.Rows(0)("name"), ""), Logging.LOG_TYPE.ltDebug, Logging.LOG_SOURCE.lsService)
                sSerializedPrinterSettings = NullToString(dtPrinterSettings.Rows(0)("serialized_printerinfo"), "")

            Catch e2 As Exception
                AddToAppSpecificDatabaseLog("Error Getting Printer Settings: " & vbCrLf & GetExceptionText(e2, 25), Logging.LOG_TYPE.ltError, Logging.LOG_SOURCE.lsService)
                Exit Sub
            End Try
            ' An empty stored value means the printer was never configured, so printing stops
            ' before deserialization is attempted.
            If String.IsNullOrWhiteSpace(sSerializedPrinterSettings) Then
                AddToAppSpecificDatabaseLog("Error Deserializing Printer Settings for Door ID: " & iDoorID, Logging.LOG_TYPE.ltError, Logging.LOG_SOURCE.lsService)
                Exit Sub
            End If
            Dim ps As PageSettings = Nothing
            Try
                ps = DeSerializePrinterSettings(Of PageSettings)(sSerializedPrinterSettings)
                ' A non-empty string that does not deserialize comes back as Nothing, because
                ' DeSerializePrinterSettings swallows errors. Throwing here sends it to the same
                ' log-and-exit path as a real exception.
                If ps Is Nothing Then
                    Throw New Exception("Is this a valid printer?  Please configure the printer again." & vbCrLf &
                                               "Print Settings- " & sSerializedPrinterSettings)
                End If
            Catch ex1 As Exception
                AddToAppSpecificDatabaseLog("Exception Deserializing Printer Settings for Door ID: " & iDoorID & vbCrLf & GetExceptionText(ex1, 25), Logging.LOG_TYPE.ltError, Logging.LOG_SOURCE.lsService)
                Exit Sub
            End Try

            Dim dt As DataTable
            Dim sError1 = ""
            ' The layout is found through badge, then user, then user profile; a badge with no
            ' profile or layout still returns a row, but with null layout columns.
            dt = GetDataTableBySQL("SELECT bl.id as layout_id, bl.badge_data,bl.query_string " & _
                                   "FROM badges b " & _
                                       "LEFT JOIN users u on u.id = b.user_id " & _
                                       "LEFT JOIN user_profiles up on up.id = u.user_profile_id " & _
                                       "LEFT JOIN badge_layouts bl ON bl.id = up.badge_layout_id WHERE b.id = " & iBadgeID, conn, trans, sError1)

            Dim sPrintBadgeHtml As String = ""
            Dim sPrintQuery As String = ""

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                AddToAppSpecificDatabaseLog("Error Getting Badge Layout for Badge ID: " & iBadgeID & vbCrLf & sError1, Logging.LOG_TYPE.ltError, Logging.LOG_SOURCE.lsService)
                Exit Sub
            End If

            Dim iLayoutID As Integer = NullToInteger(dt.Rows(0)("layout_id"), -1)
            sPrintBadgeHtml = NullToString(dt.Rows(0)("badge_data"), "")
            sPrintQuery = NullToString(dt.Rows(0)("query_string"), "")

            ' When the layout has no query of its own, the built-in query is used.
            If sPrintQuery = "" Then sPrintQuery = SQL_DefaultBadgePrintingQuery()

            ' The badge id is placed by plain text replacement, so badge 42 turns "WHERE b.id =
            ' @badge_id" into "WHERE b.id = 42".
            sPrintQuery = sPrintQuery.Replace("@badge_id", iBadgeID)

            'Check if we already have that printer in our class that needs to be called
            'Otherwise add this printer to our list!
            Try
                ' The lock serializes every search and change of lstBadgePrinters and each
                ' RunPrint call, so two dispatches cannot both create or replace a printer for the
                ' same key.
                SyncLock oRunPrintingLockObject
                    Dim xpePrintJob As XPEBadgePrinter = Nothing
                    For Each p In lstBadgePrinters
                        ' A printer job is reused only when both the layout HTML and the printer
                        ' name match exactly; a change to either one creates a separate job.
                        If p.BadgeLayout = sPrintBadgeHtml And p.sPrintSettings.PrinterSettings.PrinterName = ps.PrinterSettings.PrinterName Then
                            xpePrintJob = p
                            If xpePrintJob IsNot Nothing Then
                                ' A matching job that is no longer running is closed, and a new
                                ' one is built from the current layout and page settings and takes
                                ' its place in the list. That new job is the one that runs this
                                ' print.
                                If Not xpePrintJob.bRunning Then
                                    'Clean up if not running
                                    xpePrintJob.Close()
                                    xpePrintJob = Nothing
                                    'And Create New xpePRintJob
                                    xpePrintJob = New XPEBadgePrinter(g_sConn, cDb.GetDbConnNameType(g_iConnType), AddressOf AddToAppSpecificDatabaseLog, sPrintBadgeHtml, ps)
                                    ' The replacement takes the old job's position in the list, so
                                    ' the list keeps one entry per layout and printer pair.
                                    lstBadgePrinters(lstBadgePrinters.IndexOf(p)) = xpePrintJob
                                End If
                            End If
                            AddToAppSpecificDatabaseLog("Exiting XPEBadgePrinter Found for " & ps.PrinterSettings.PrinterName, Logging.LOG_TYPE.ltDebug, Logging.LOG_SOURCE.lsService)
                            Exit For
                        End If
                    Next

                    ' This is reached when no entry matched, or when the loop found none to reuse,
                    ' and a new job is appended.
                    If xpePrintJob Is Nothing Then
                        xpePrintJob = New XPEBadgePrinter(g_sConn, cDb.GetDbConnNameType(g_iConnType), AddressOf AddToAppSpecificDatabaseLog, sPrintBadgeHtml, ps)
                        lstBadgePrinters.Add(xpePrintJob)
                        AddToAppSpecificDatabaseLog("New XPEBadgePrinter Added for " & ps.PrinterSettings.PrinterName, Logging.LOG_TYPE.ltDebug, Logging.LOG_SOURCE.lsService)
                    End If
                    xpePrintJob.RunPrint(sPrintQuery)
                End SyncLock

            Catch e2 As Exception
                AddToAppSpecificDatabaseLog(GetExceptionText(e2, 25), Logging.LOG_TYPE.ltError, Logging.LOG_SOURCE.lsService)
            End Try

        Catch e1 As Exception
            AddToAppSpecificDatabaseLog(GetExceptionText(e1, 25), Logging.LOG_TYPE.ltError, Logging.LOG_SOURCE.lsService)
        End Try

    End Sub

    Public Function SQL_DefaultBadgePrintingQuery() As String
        Dim sSelect As String = ""

        If g_iConnType = modDatabase.DB_TYPES.dbtSQLServer Then
            ' SQL Server style 106 gives "dd mon yyyy" and style 108 gives "hh:mi:ss", so
            ' start_date and end_date come back as single formatted strings. ISNULL turns a
            ' missing host into an empty host_name.
            sSelect = "u.id, u.first_name, u.last_name, u.mi, u.employee_no, u.email, u.telephone, u.telephone_cell, u.address_line_1, u.address_line_2, u.address_city, u.state, u.address_zip, u.address_country, u.title, " & _
                                       "(CONVERT(VARCHAR(11), u.start_date, 106) + ' ' + CONVERT(VARCHAR(10), u.start_date, 108)) as start_date, " & _
                                       " (CONVERT(VARCHAR(11), u.end_date, 106) + ' ' + CONVERT(VARCHAR(10), u.end_date, 108)) as end_date, " & _
                                       " b.badge_no, bt.name as 'badge_type_name', b.activation_date, b.expiration_date, " & _
                                       "c.name as 'company_name', c.address as 'company_address_line_1', c.address_2 as 'company_address_line_2', c.city as 'company_city', c.state as 'company_state', c.zip as 'company_zip', c.country as 'company_country', " & _
                                       "up.name as 'user_profile_name', " & _
                                       "p.picture, " & _
                                       "ISNULL((select h.first_name + ' ' + h.last_name from users h where h.id = u.host_id),'') as host_name "
        Else

            ' Other connection types return raw dates and use || and IFNULL in place of + and
            ' ISNULL.
            sSelect = "u.id, u.first_name, u.last_name, u.mi, u.employee_no, u.email, u.telephone, u.telephone_cell, u.address_line_1, u.address_line_2, u.address_city, u.state, u.address_zip, u.address_country, u.title, " & _
                                       "u.start_date, " & _
                                       "u.end_date, " & _
                                       "b.badge_no, bt.name as 'badge_type_name', b.activation_date, b.expiration_date, " & _
                                       "c.name as 'company_name', c.address as 'company_address_line_1', c.address_2 as 'company_address_line_2', c.city as 'company_city', c.state as 'company_state', c.zip as 'company_zip', c.country as 'company_country', " & _
                                       "up.name as 'user_profile_name', " & _
                                       "p.picture, " & _
                                       "IFNULL((select h.first_name || ' ' || h.last_name from users h where h.id = u.host_id),'') as host_name "
        End If

            ' Only one of TOP 1 and LIMIT 1 is added, chosen by connection type. The WHERE filter
            ' on b.id means a user with no matching badge yields no row despite the LEFT JOIN.
            Return "SELECT " & IIf(g_iConnType = DB_TYPES.dbtSQLServer, "TOP 1 ", "") & sSelect & _
                "FROM users u " & _
                "LEFT JOIN badges b On b.user_id = u.id " & _
                "LEFT JOIN badge_types bt On bt.id = b.badge_type_id " & _
                "LEFT JOIN companies c On c.id = u.company_id " & _
                "LEFT JOIN user_profiles up on up.id = u.user_profile_id " & _
                "LEFT JOIN pictures p On p.id = u.picture_id " & _
                "WHERE b.id = @badge_id " & _
                "And u.deleted_at Is NULL And b.deleted_at Is NULL " & _
                IIf(g_iConnType <> DB_TYPES.dbtSQLServer, "LIMIT 1 ", "")
    End Function
    ''' <summary>
    ''' Writes a message to the database log, filtered by the per-source levels in g_Settings.
    ''' Before g_Settings exists, every message is written unfiltered.
    ''' </summary>
    Public Sub AddToAppSpecificDatabaseLog(sMsg As String, Optional iType As Logging.LOG_TYPE = Logging.LOG_TYPE.ERR, Optional iSource As LOG_SOURCE = LOG_SOURCE.SERVER)
        If g_Settings Is Nothing Then
            DatabaseLogger.AddToDatabaseLog(sMsg, iType, iSource)
        Else
            ' For the filtered sources a message is dropped when its type value is greater than
            ' that source's level; a level of 2 passes types 0 through 2 and drops 3.
            Select Case iSource
                Case LOG_SOURCE.lsDataManager
                    If g_Settings.LogLevelDataManager < iType Then Exit Select
                    DatabaseLogger.AddToDatabaseLog(sMsg, iType, iSource)

                Case LOG_SOURCE.lsDesktop
                    If g_Settings.LogLevelDesktop < iType Then Exit Select
                    DatabaseLogger.AddToDatabaseLog(sMsg, iType, iSource)

                Case LOG_SOURCE.lsHandheld
                    If g_Settings.LogLevelHandheld < iType Then Exit Select
                    DatabaseLogger.AddToDatabaseLog(sMsg, iType, iSource)

                Case LOG_SOURCE.lsRFID
                    If g_Settings.LogLevelRFID < iType Then Exit Select
                    DatabaseLogger.AddToDatabaseLog(sMsg, iType, iSource)

                Case LOG_SOURCE.lsService
                    If g_Settings.LogLevelService < iType Then Exit Select
                    DatabaseLogger.AddToDatabaseLog(sMsg, iType, iSource)

                Case LOG_SOURCE.lsWebServer
                    ' Web server messages, and sources not listed above, are always written,
                    ' whatever the settings hold.
                    DatabaseLogger.AddToDatabaseLog(sMsg, iType, iSource)

                Case Else
                    DatabaseLogger.AddToDatabaseLog(sMsg, iType, iSource)
            End Select
        End If
    End Sub

#End Region

End Module
