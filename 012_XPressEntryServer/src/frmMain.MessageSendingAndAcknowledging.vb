' Runs the messages tab of the main form. Administrators store installer files in download_files,
' choose a control message type and its payload, and queue one message per chosen reader inside a
' single transaction. Received messages in the grid can be acknowledged, unacknowledged or
' deleted, either by selected rows or in bulk under the current search filter. The message type
' combo decides which input panel is shown, and the file combo supplies the file id and arguments
' for installs. m_dicMessageSearchFilterParameters is shared by the search button and the bulk
' acknowledge so both act on the same filter.
Imports System.IO
Imports Ralvaria.Utilities
Imports Ralvaria.DatabaseSync
Imports XPressEntry
Imports System.Data.Common
Imports XPressEntryAPIServiceInterface
Imports Ralvaria.Forms
Imports Ralvaria.Encryption


Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase


#Region " Module/Class Level Declarations "

    Friend WithEvents cboMessageType As System.Windows.Forms.ComboBox
    Friend WithEvents lblCustomMessageHeader As System.Windows.Forms.Label
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlMessageFileInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlCustomMessage As System.Windows.Forms.Panel
    ''' <summary>
    ''' Items are ItemWithID entries holding reader ids; when the first item is highlighted, the
    ''' send handler treats it as "send to all".
    ''' </summary>
    Friend WithEvents clbMessageReaders As System.Windows.Forms.CheckedListBox
    Friend WithEvents cboMessageFileName As System.Windows.Forms.ComboBox
    Friend WithEvents dgvMessages As System.Windows.Forms.DataGridView
    Friend WithEvents txtAdditionArguments As System.Windows.Forms.TextBox
    Friend WithEvents pnlMessageOther As System.Windows.Forms.Panel
    Friend WithEvents txtMessageOtherInfo As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Holds the two date pickers below, which are only read when the message type is
    ''' RESEND_BADGE_ACTIVITIES.
    ''' </summary>
    Friend WithEvents pnlResendActivity As Panel
    Friend WithEvents dtpActStartDate As DateTimePicker
    Friend WithEvents dtpActEndDate As DateTimePicker

    '   Messages and control functions


#End Region

#Region " Public Functions/Subs "


    ''' <summary>
    ''' Reads the whole chosen file into memory and inserts it as a download_files row, then reloads
    ''' the file combo. Version is worked out as in this trace: for "C:\apps\Reader.2.5.1.apk",
    ''' strFileName is "Reader.2.5.1.apk", sTemp is "2.5.1.apk", the stored version is "251" and the
    ''' file type is "apk".
    ''' </summary>
    Private Sub btnAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Add a file to the database to be sent to the client.
        ' We'll assume for the time being that this software version info is a 4 computer number
        Dim ofd As New OpenFileDialog
        Dim sFile As String
        Dim sTemp As String


        ' The chosen filter index is never read afterwards, so the stored type always comes from
        ' the file's extension.
        ofd.Filter = "Android APK File(*.apk)|*.apk|Windows Installer Files (*.msi)|*.msi|All files (*.*)|*.*"


        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sFile = ofd.FileName

            ' The file is checked again after the dialog because it could be gone by the time it
            ' is read.
            If File.Exists(sFile) Then
                Dim file_data As Byte()

                file_data = IO.File.ReadAllBytes(sFile)

                ' The two lists are kept in step: each column name is added just before its value,
                ' so the same index in both lists refers to one column.
                Dim lstNames As New List(Of String)
                Dim lstData As New List(Of Object)

                Dim strFileName As String = ""
                Dim strVersion As String = ""

                ' Text after the last dot. If the path has no dot, LastIndexOf returns -1, the
                ' start becomes 0 and the whole path is used.
                Dim strFileType As String = sFile.Substring(sFile.LastIndexOf(".") + 1)
                strFileName = sFile.Substring(sFile.LastIndexOf("\") + 1)
                ' Drops everything up to the first dot of the file name, so digits in the base
                ' name are left out of the version; "App2.1.0.apk" gives "1.0.apk" and then "10".
                sTemp = strFileName.Substring(strFileName.IndexOf(".") + 1)

                lstNames.Add("file_name")
                lstData.Add(strFileName)

                lstNames.Add("additional_arguments")
                lstData.Add(txtAdditionArguments.Text)

                lstNames.Add("version")

                ' MSI files carry their own ProductVersion. GetMsiInfo returns an empty string on
                ' any failure, and in that case the digits of the name are used instead.
                If strFileType.ToLower.EndsWith("msi") Then
                    Dim strTempVersion As String = ""

                    strTempVersion = GetMsiInfo(sFile, "ProductVersion")
                    If String.IsNullOrEmpty(strTempVersion) Then
                        strTempVersion = ParseDigits(sTemp)
                    End If

                    lstData.Add(strTempVersion)
                Else
                    lstData.Add(ParseDigits(sTemp))
                End If

                lstNames.Add("file_type")
                lstData.Add(strFileType)

                lstNames.Add("file_data")
                lstData.Add(file_data)

                lstNames.Add("updated_at")
                ' Both timestamps come from separate calls, so they can differ by the time between
                ' them.
                lstData.Add(UtcNowForDBInsert())

                lstNames.Add("created_at")
                lstData.Add(UtcNowForDBInsert())


                Dim sErr As String = ""

                ' On failure sErr holds the reason, and it is added to the message shown to the
                ' user.
                If Not InsertRecord(lstNames, lstData, "download_files", g_sConn, 0, Nothing, Nothing, sErr, True, -1) Then
                    MsgBox(GetLocalizedResource("frmMain_17008_Error_Adding_File_") & sErr)
                End If

                ' The combo is reloaded whether or not the insert succeeded.
                FillMessagesFileCombo()

            Else
                MsgBox(GetLocalizedResource("frmMain_17015_Could_Not_Find_File_") & sFile)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Loads the chosen download_files row and fills the arguments box from it. For msi and cab
    ''' files the stored arguments are replaced by fixed defaults; for example, an msi stored with
    ''' "/quiet" shows "/passive". Other types keep what was stored.
    ''' </summary>
    Private Sub cboMessageFileName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As DataRowCollection
        Dim sql As String
        Dim sError As String = ""
        Dim sfiletype As String = ""

        Dim iwID As ItemWithID = cboMessageFileName.SelectedItem

        ' A cleared combo also raises this event and has nothing to look up.
        If iwID Is Nothing Then Exit Sub

        sql = "SELECT * from download_files where id=" & iwID.ID

        i = GetDataRowsBySQL(sql, Nothing, Nothing, sError, -1)

        ' When no row is found or the query fails, the arguments box keeps its previous text.
        If Not i Is Nothing AndAlso i.Count > 0 Then
            sfiletype = NullToString(i(0)("file_type"), "")

            txtAdditionArguments.Text = NullToString(i(0)("additional_arguments"), "")

            ' The comparison ignores case, so "MSI" and "msi" match alike.
            If sfiletype.ToLower = "msi" Then
                txtAdditionArguments.Text = "/passive"
            ElseIf sfiletype.ToLower = "cab" Then
                txtAdditionArguments.Text = "/noui"
            End If

        End If
    End Sub

    Private Sub FillMessagesFileCombo()
        ' The display text is "version : file_name", for example "251 : Reader.2.5.1.apk". SQL
        ' Server joins strings with +, while the other supported databases use ||. Soft-deleted
        ' rows (deleted_at set) are left out, and the newest rows come first.
        FillComboBoxFromDB(cboMessageFileName, "SELECT " & If(g_iConnType = DB_TYPES.SQLServer, "version + ' : ' + file_name", "version || ' : ' || file_name") & " as file_name, id FROM download_files WHERE deleted_at IS NULL ORDER BY created_at DESC", "", True, -1, True, "file_name", Nothing, Nothing, False, False, "DO_NOT_INCLUDE", "DO_NOT_INCLUDE")
    End Sub

    ''' <summary>
    ''' Shows the input panel that matches the chosen message type; each handled type ends with one
    ''' of the four panels visible. The custom message panel is reused for several types, and only
    ''' its header text changes.
    ''' </summary>
    Private Sub cboMessageType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Swap the visibility of the extra info panel to contain the correct data.
        Dim iwID As ItemWithID = cboMessageType.SelectedItem

        If iwID Is Nothing Then Exit Sub

        ' The ACK cases have empty bodies, as does any type not listed, so choosing them leaves
        ' the panels exactly as they were.
        Select Case CType(iwID.ID, XPE_CONTROL_MESSAGES)
            Case XPE_CONTROL_MESSAGES.CUSTOM_MESSAGE_ACK
            Case XPE_CONTROL_MESSAGES.INSTALL_HH_SOFTWARE_ACK
            Case XPE_CONTROL_MESSAGES.RESTART_SOFTWARE_ACK
            Case XPE_CONTROL_MESSAGES.RESTART_HH_ACK
            Case XPE_CONTROL_MESSAGES.UPLOAD_AND_CHECK_HH_DB_ACK
            Case XPE_CONTROL_MESSAGES.VACUUM_HH_DATABASE_ACK
            Case XPE_CONTROL_MESSAGES.RUN_SCRIPT_ACK
            Case XPE_CONTROL_MESSAGES.REMOTE_CONTROL_ACK
            Case XPE_CONTROL_MESSAGES.RUN_SQL_ACK
            Case XPE_CONTROL_MESSAGES.RUN_SCALAR_SQL_ACK
            Case XPE_CONTROL_MESSAGES.DB_INTEGRITY_CHECK_ACK
            Case XPE_CONTROL_MESSAGES.DB_RESET_AND_UPDATE_ACK

            Case XPE_CONTROL_MESSAGES.CUSTOM_MESSAGE
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Show()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlCustomMessage.BringToFront()
                lblCustomMessageHeader.Text = GetLocalizedResource("frmMain_10069_Custom_Message")

            Case XPE_CONTROL_MESSAGES.INSTALL_HH_SOFTWARE
                pnlMessageFileInfo.Show()
                pnlCustomMessage.Hide()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlMessageFileInfo.BringToFront()

            Case XPE_CONTROL_MESSAGES.RESTART_HH
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.Show()
                pnlMessageOther.BringToFront()
                txtMessageOtherInfo.Text = GetLocalizedResource("frmMain_10080_This_will_restart_the_device_as_if_youd_pressed_the_reset_button")

            Case XPE_CONTROL_MESSAGES.RESTART_SOFTWARE
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Hide()
                pnlMessageOther.Show()
                pnlResendActivity.Hide()
                pnlMessageOther.BringToFront()
                txtMessageOtherInfo.Text = GetLocalizedResource("frmMain_10086_This_will_restart_just_the_handheld_software")

            Case XPE_CONTROL_MESSAGES.UPLOAD_AND_CHECK_HH_DB
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.Show()
                pnlMessageOther.BringToFront()
                txtMessageOtherInfo.Text = GetLocalizedResource("frmMain_10092_This_will_Upload_a_copy_of_the_handheld_database_and_validate_the_data_integrity")

            Case XPE_CONTROL_MESSAGES.VACUUM_HH_DATABASE
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Hide()
                pnlMessageOther.Show()
                pnlResendActivity.Hide()

                pnlMessageOther.BringToFront()
                txtMessageOtherInfo.Text = GetLocalizedResource("frmMain_10098_This_will_compress_and_defragment_the_handheld_dataabse_It_can_take_a_while")

            Case XPE_CONTROL_MESSAGES.RUN_SCRIPT
                lblCustomMessageHeader.Text = GetLocalizedResource("frmMain_10100_bat_or_other_script_file")
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Show()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.BringToFront()

            Case XPE_CONTROL_MESSAGES.REMOTE_CONTROL
                lblCustomMessageHeader.Text = GetLocalizedResource("frmMain_10106_IP_or_Name_of_Remote_Control_Host")
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Show()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.BringToFront()

            Case XPE_CONTROL_MESSAGES.RUN_SQL
                lblCustomMessageHeader.Text = "SQL Non-Query"
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Show()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.BringToFront()

            Case XPE_CONTROL_MESSAGES.RUN_SCALAR_SQL
                lblCustomMessageHeader.Text = "Scalar SQL Query"
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Show()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.BringToFront()

            Case XPE_CONTROL_MESSAGES.UPLOAD_FILE
                lblCustomMessageHeader.Text = "Send File to Server"
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Show()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.BringToFront()

            Case XPE_CONTROL_MESSAGES.DB_INTEGRITY_CHECK
                lblCustomMessageHeader.Text = "Run a DB Integrity Check on Device"
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Show()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.BringToFront()

            Case XPE_CONTROL_MESSAGES.DB_RESET_AND_UPDATE
                lblCustomMessageHeader.Text = "Wipe the device and have it download all data again."
                pnlMessageFileInfo.Hide()
                pnlCustomMessage.Show()
                pnlMessageOther.Hide()
                pnlResendActivity.Hide()

                pnlMessageOther.BringToFront()
            Case XPE_CONTROL_MESSAGES.RESEND_BADGE_ACTIVITIES
                ' The pickers are reset each time this type is chosen, so a range from an earlier
                ' send is not reused.
                dtpActStartDate.ResetText()
                dtpActEndDate.ResetText()
                pnlResendActivity.Show()
                pnlCustomMessage.Hide()
                pnlMessageOther.Hide()
                pnlMessageFileInfo.Hide()
                pnlResendActivity.BringToFront()
        End Select


    End Sub

    ''' <summary>
    ''' Builds the payload text for the chosen type, checks the targets, and then saves one message
    ''' per reader inside one transaction, so either every reader gets it or none does. sGMTtime is
    ''' computed once, so all copies share the same UTC timestamp.
    ''' </summary>
    Private Sub btnSendCanned_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim iSendTo As Integer = -1
        Dim sCannedMessage As String = ""
        Dim iSendFrom As Integer = -1
        Dim bSendAll As Boolean = False
        Dim sGMTtime As String = Format(Date.UtcNow, "yyyy-MM-dd HH:mm:ss")
        Dim ePCAppCTMessageType As XPE_CONTROL_MESSAGES = -1

        ' -1 is the fallback passed in for no selection, and it is tested next.
        ePCAppCTMessageType = CType(ItemWithID.GetComboIDValue(cboMessageType, -1), XPE_CONTROL_MESSAGES)

        If ePCAppCTMessageType = -1 Then
            MsgBox(GetLocalizedResource("frmMain_10126_Message_Type_is_Required"), MsgBoxStyle.Exclamation, GetLocalizedResource("frmMain_10126_1_Warning"))
            Exit Sub
        End If

        If ePCAppCTMessageType = XPE_CONTROL_MESSAGES.INSTALL_HH_SOFTWARE Then
            If cboMessageFileName.SelectedItem Is Nothing Then
                MsgBox("A file must be selected.", MsgBoxStyle.Exclamation, GetLocalizedResource("frmMain_10126_1_Warning"))
                Exit Sub
            End If
            ' The payload has two CRLF-separated lines, for example "ROUTE=/files/file_id=7" then
            ' "ARGS=/passive" for file id 7.
            sCannedMessage = "ROUTE=" & "/files/file_id=" & cboMessageFileName.SelectedItem.ID & vbCrLf & "ARGS=" & txtAdditionArguments.Text
        ElseIf ePCAppCTMessageType = XPE_CONTROL_MESSAGES.RESEND_BADGE_ACTIVITIES Then
            ' Only the date part is compared with Now. Today's date is midnight, which is not
            ' after Now, so today is allowed as a start or end date.
            If Not dtpActStartDate.Value.Date > Now AndAlso Not dtpActEndDate.Value.Date > Now Then
                If Not dtpActEndDate.Value.Date < dtpActStartDate.Value.Date Then
                    ' The payload is "start&end", both times converted to UTC and formatted as
                    ' yyyy-MM-dd HH:mm:ss.
                    sCannedMessage = dtpActStartDate.Value.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss") & "&" & dtpActEndDate.Value.ToUniversalTime.ToString("yyyy-MM-dd HH:mm:ss")
                Else
                    MsgBox("Activity end date could not be greater than start date.")
                    Exit Sub
                End If
            Else
                MsgBox("Activity start date and end date could not be in future.")
                Exit Sub
            End If

        Else
            ' All other types send the text box exactly as typed, for example the script, the SQL
            ' text or the remote control host.
            sCannedMessage = txtMessage.Text
        End If

        iSendFrom = LoggedInUser.UserID

        ' This guard counts highlighted items, while the per-reader loop further down walks the
        ' checked items.
        If clbMessageReaders.SelectedIndices.Count = 0 Then
            MsgBox(GetLocalizedResource("frmMain_10141_Must_have_a_reader_selected"), MsgBoxStyle.Exclamation, GetLocalizedResource("frmMain_10126_1_Warning"))
            Exit Sub
        End If

        ' Based on the PCCTAppMessageType, we have to do some things differently, when sending the messages.
        If clbMessageReaders.GetSelected(0) Then
            ' In send-all mode every item is sent a message with its own ID, the first item
            ' included.
            bSendAll = True
        End If

        Dim oConn As DbConnection = Nothing
        Dim oTran As DbTransaction = Nothing
        Dim sError As String = ""

        Try

            ' A dedicated connection and transaction make the per-reader inserts commit or roll
            ' back together.
            oConn = modDatabase.NewDBConnection(g_sConn, CType(-1, modDatabase.DB_TYPES))
            oConn.Open()
            oTran = oConn.BeginTransaction()

            If bSendAll Then
                For Each iwID As ItemWithID In clbMessageReaders.Items
                    iSendTo = iwID.ID

                    SaveMessage(ePCAppCTMessageType, sCannedMessage, iSendFrom, iSendTo, -1, sGMTtime, 1, sError, oConn, oTran)
                Next
            Else
                For iCtr As Integer = 0 To clbMessageReaders.CheckedIndices.Count - 1

                    iSendTo = CType(clbMessageReaders.Items(clbMessageReaders.CheckedIndices(iCtr)), ItemWithID).ID

                    SaveMessage(ePCAppCTMessageType, sCannedMessage, iSendFrom, iSendTo, -1, sGMTtime, 1, sError, oConn, oTran)
                Next
            End If

            ' oTran is cleared after the commit so the Finally block does not roll back a
            ' transaction that is already committed.
            oTran.Commit()
            oTran.Dispose()
            oTran = Nothing

        Catch ex As Exception
            ' The failure is logged and shown to the user. The Finally block then rolls back, so
            ' none of the readers get the message.
            AddToAppSpecificDatabaseLog(GetLocalizedResource("frmMain_10175_Error_Saving_Message_") & GetExceptionText(ex, 25), Ralvaria.Utilities.Logging.LOG_TYPE.L_WARNING, CType(0, Ralvaria.Utilities.Logging.LOG_SOURCE))
            MsgBox(GetLocalizedResource("frmMain_10175_Error_Saving_Message_") & ex.Message, MsgBoxStyle.Exclamation, GetLocalizedResource("frmMain_10126_1_Warning"))
        Finally

            ' oTran is still set here only when the commit was not reached.
            If Not oTran Is Nothing Then
                oTran.Rollback()
                oTran.Dispose()
                oTran = Nothing
            End If

            If Not oConn Is Nothing Then

                If oConn.State = ConnectionState.Open Then
                    oConn.Close()
                End If

                oConn.Dispose()
                oConn = Nothing
            End If
        End Try

        ' The message list is reloaded even after a failed save.
        LoadMessagesTab()
        XPE_UpdateCachedVersionsResponse()

    End Sub

    ''' <summary>
    ''' Marks the selected rows as read in both the grid and the database. Read rows use a regular
    ''' font and unread rows bold. For example, rows with ids 3 and 8 build "3,8," which is trimmed
    ''' to "3,8" and used in one UPDATE.
    ''' </summary>
    Private Sub MarkAcknowledgedToolStripMenuItem_Click(sender As Object, e As EventArgs)

        If dgvMessages.SelectedRows.Count > 0 Then
            Dim sMessageIDs As String = ""
            For Each drObject As DataGridViewRow In dgvMessages.SelectedRows
                Dim iMessageID As Integer = CInt(drObject.DataBoundItem("id"))
                sMessageIDs = sMessageIDs & iMessageID & ","
                drObject.DefaultCellStyle.Font = New Font(dgvMessages.DefaultCellStyle.Font, FontStyle.Regular)
                drObject.DataBoundItem("acknowledged") = True
            Next

            ' The Count > 0 guard ensures at least one id, so the IN list is never empty.
            sMessageIDs = sMessageIDs.TrimEnd(",")

            Dim sSql As String = "UPDATE messages set acknowledged = 1, updated_at=NOW()  WHERE id IN (" & sMessageIDs & ")"
            Dim serror As String = ""

            modDatabase.ExecuteNonQuery(sSql, serror, Nothing, Nothing, 0)

            UpdateMessagesAlert()
        End If
    End Sub

    ''' <summary>
    ''' Same as marking read, but it sets acknowledged to 0 and restores the bold font used for
    ''' unread rows.
    ''' </summary>
    Private Sub MarkUnacknowledgedToolStripMenuItem_Click(sender As Object, e As EventArgs)

        If dgvMessages.SelectedRows.Count > 0 Then
            Dim sMessageIDs As String = ""
            For Each drObject As DataGridViewRow In dgvMessages.SelectedRows
                Dim iMessageID As Integer = CInt(drObject.DataBoundItem("id"))
                sMessageIDs = sMessageIDs & iMessageID & ","
                drObject.DefaultCellStyle.Font = New Font(dgvMessages.DefaultCellStyle.Font, FontStyle.Bold)
                drObject.DataBoundItem("acknowledged") = False
            Next

            sMessageIDs = sMessageIDs.TrimEnd(",")

            Dim sSql As String = "UPDATE messages set acknowledged = 0, updated_at=NOW() WHERE id IN (" & sMessageIDs & ")"
            Dim serror As String = ""

            modDatabase.ExecuteNonQuery(sSql, serror, Nothing, Nothing, 0)

            UpdateMessagesAlert()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected messages by id. Their grid rows are removed only when the delete
    ''' reports no error; otherwise the error is shown and the grid is left unchanged.
    ''' </summary>
    Private Sub ToolStripMenuItemDeleteMessage_Click(sender As Object, e As EventArgs)

        If dgvMessages.SelectedRows.Count > 0 Then
            Dim sMessageIDs As String = ""
            For Each drObject As DataGridViewRow In dgvMessages.SelectedRows
                Dim iMessageID As Integer = CInt(drObject.DataBoundItem("id"))
                sMessageIDs = sMessageIDs & iMessageID & ","
            Next

            sMessageIDs = sMessageIDs.TrimEnd(",")

            ' The messages are deleted from the database in one statement and then removed from
            ' the grid.
            Dim sSql As String = "DELETE FROM messages WHERE id IN (" & sMessageIDs & ")"
            Dim serror As String = ""

            modDatabase.ExecuteNonQuery(sSql, serror, Nothing, Nothing, 0)

            If serror = "" Then
                For Each drObject As DataGridViewRow In dgvMessages.SelectedRows
                    dgvMessages.Rows.Remove(drObject)
                Next
            Else
                MsgBox(serror)
            End If

            UpdateMessagesAlert()

        End If

    End Sub

    ''' <summary>
    ''' The update touches only rows whose acknowledged is 0 or NULL, so rows already read keep
    ''' their updated_at.
    ''' </summary>
    Private Sub btnAcknowledgeAllMessages_Click(sender As Object, e As EventArgs)
        ' Marks all unread messages, or all filtered unread messages, as read.

        Dim sWhereClause As String = ""
        Dim sSql As String = ""
        Dim sError As String = ""

        If Not m_dicMessageSearchFilterParameters Is Nothing AndAlso m_dicMessageSearchFilterParameters.ContainsKey("WhereClause") Then
            sWhereClause = m_dicMessageSearchFilterParameters.Item("WhereClause")
        End If

        Dim eDR As DialogResult = DialogResult.Cancel

        ' The confirmation text depends on whether a filter is active, so the user knows whether
        ' every message or only the filtered ones will change.
        If sWhereClause = "" Then
            eDR = MsgBox(GetLocalizedResource("frmMain_13207_Are_you_sure_you_want_to_mark_ALL_messages_as_read"), MsgBoxStyle.OkCancel, GetLocalizedResource("frmMain_13207_1_Mark_All_Read"))
        Else
            eDR = MsgBox(GetLocalizedResource("frmMain_13209_Are_you_sure_you_want_to_mark_all_filtered_messages_as_read"), MsgBoxStyle.OkCancel, GetLocalizedResource("frmMain_13209_1_Mark_Filtered_Messages_Read"))
        End If

        If eDR = DialogResult.OK Then
            ' The filter's "[m]." alias prefixes are removed because this UPDATE has no alias; for
            ' example "[m].reader_id = 5" becomes "reader_id = 5".
            sSql = "UPDATE messages SET acknowledged=1, updated_at=NOW() WHERE (acknowledged=0 or acknowledged is null)" & IIf(sWhereClause = "", "", " AND (" & sWhereClause.Replace("[m].", "") & ")")

            modDatabase.ExecuteNonQuery(sSql, sError, Nothing, Nothing, 0)

            UpdateMessagesAlert()

            LoadMessagesTab()
        End If
    End Sub


    Private Sub btnSearch_Click(sender As Object, e As EventArgs)
        ' The shared filter dictionary is passed to the filter form. Only on OK are the alert and
        ' the grid reloaded to match it.
        Dim dr As DialogResult = frmMessageSearchFilter.ShowMessageSearchFilterForm(m_dicMessageSearchFilterParameters)

        If dr = DialogResult.OK Then
            UpdateMessagesAlert()
            LoadMessagesTab()
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the digit characters, in order; for example "2.5.1.apk" gives "251" and "v10b"
    ''' gives "10". In VB an empty string equals Nothing, so both return "".
    ''' </summary>
    Function ParseDigits(strRawValue As String) As String
        Dim FoundNumber As String = ""

        If strRawValue = Nothing Then Return FoundNumber

        For Each letter As Char In strRawValue.ToCharArray
            If Char.IsDigit(letter) Then FoundNumber &= letter
        Next
        Return FoundNumber
    End Function

    ''' <summary>
    ''' Creates the Windows Installer COM object by ProgID and opens the package read-only (mode 0).
    ''' It then reads the first matching row of the Property table and returns its Value column. Any
    ''' exception is swallowed, and the result stays empty, which callers treat as "not found".
    ''' </summary>
    Public Function GetMsiInfo(ByVal msiPath As String, ByVal info As String) As String
        Dim version As String = String.Empty
        Dim installer As WindowsInstaller.Installer = Nothing
        Dim database As WindowsInstaller.Database = Nothing
        Dim view As WindowsInstaller.View = Nothing
        Dim record As WindowsInstaller.Record = Nothing
        Try
            Dim WindowsInstaller As Type = Type.GetTypeFromProgID("WindowsInstaller.Installer")
            installer = Activator.CreateInstance(WindowsInstaller)
            database = installer.OpenDatabase(msiPath, 0)
            ' The requested property name is placed inside quotes in the query text.
            Dim property_Renamed As String = String.Format("SELECT Value FROM Property WHERE Property='{0}'", info)
            view = database.OpenView(property_Renamed)
            view.Execute(Nothing)
            record = view.Fetch()
            If record IsNot Nothing Then
                version = record.StringData(1)
            End If
        Catch ex As Exception
        Finally
            ' COM references are released in reverse order of creation, and each is released only
            ' if it was created before any failure.
            If record IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(record)
            If view IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(view)
            If database IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(database)
            If installer IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(installer)
        End Try
        Return version
    End Function

    ''' <summary>
    ''' Adds a login question to the given message; only a Yes answer starts LogInOut.
    ''' </summary>
    Private Sub GiveOptionToLogin(sMsg As String)
        'Enterprise Manager Message: If your logged out because the session expired, this will popup and provide a way to quickly login without going to file>Login

        If MsgBox(sMsg & vbCrLf & GetLocalizedResource("frmMain_6807_Would_you_like_to_login_to_XPressEntry"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            LogInOut()
        End If
    End Sub


    ''' <summary>
    ''' Displays a message to the user requesting confirmation before an action is executed.
    ''' </summary>
    ''' <param name="sMsg">Confirmation message</param>
    ''' <param name="sHeader">Optional header for confirmation window. Gets set to the application information if it remains unset.</param>
    ''' <returns>A boolean value to confirm the user's action.</returns>
    ''' <remarks></remarks>
    Private Function ConfirmDialog(sMsg As String, Optional sheader As String = Nothing) As Boolean
        Dim YesNo as Boolean

        ' Closing the box counts as No, so it returns False.
        If MsgBox(sMsg,MsgBoxStyle.YesNo,sheader) = MsgBoxResult.Yes Then
            YesNo = True
        Else
            YesNo = False
        End IF

        Return YesNo

    End Function

#End Region


End Class
