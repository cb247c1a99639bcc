' Backs the OnGuard data-setup dialog by turning its controls into one options Hashtable,
' m_htOptions, and by driving a shared test OnGuardDataManager from those options.
' BuildOptionsHashTable reads every control into a fresh table, and each action that talks to
' OnGuard goes through CreateOrLoadTestConnect first, so the manager always gets the current form
' values through SetSettings. The live connection fills the mapping source fields, the segment
' checklist and the picture checks, and a cOpenAccess instance lists directories for the directory
' combo. The dialog closes with OK only when the options were built through to the subscription
' description.
Imports System.Collections.Generic
Imports System.Net.Mail
Imports System.Windows.Forms
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.modGeneral
Imports DataManagerBase
Imports System.Threading

Partial Public Class frmOnGuardDataSetup
  Inherits Form

#Region "Properties"

  ''' <summary>
  ''' Joins the IDs of the checked items in the order they appear, for example checked items with
  ''' IDs 4 and 9 give "4,9", and nothing checked gives "". ID is read late-bound from each item, so
  ''' every item must expose an ID member.
  ''' </summary>
  Private Function BuildChecklistToStringIDs(clb As CheckedListBox) As String
    Dim lstIDs As New List(Of Integer)()
    For i = 0 To clb.Items.Count - 1
      If clb.GetItemChecked(i) = True Then
        lstIDs.Add(clb.Items.Item(i).ID)
      End If
    Next
    If lstIDs Is Nothing Then Return ""

    Dim lstArray As Integer() = lstIDs.ToArray()
    If lstArray Is Nothing Then Return ""

    Return String.Join(",", lstArray)
  End Function

  ''' <summary>
  ''' Splits on commas and keeps only pieces that parse as integers, so "3,,x,7" gives [3, 7]. An
  ''' empty string gives an empty list, and sList must not be Nothing because Split is called on it
  ''' directly.
  ''' </summary>
  Private Function ParseLstOfIntegers(ByVal sList As String) As List(Of Integer)
    Dim lstInts As List(Of Integer) = New List(Of Integer)()
    For Each sID As String In sList.Split(",")
      If String.IsNullOrEmpty(sID) Then Continue For
      Dim id As Integer = -1
      If Integer.TryParse(sID, id) Then
        lstInts.Add(id)
      End If
    Next
    Return lstInts
  End Function
#End Region

#Region "Buttons"

  ''' <summary>
  ''' The dialog result is set only when BuildOptionsHashTable reached its last step, which happens
  ''' only if the subscription description passed its check. Otherwise the dialog stays open so the
  ''' user can correct the name.
  ''' </summary>
  Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
    BuildOptionsHashTable()
    If Not Me.m_htOptions.ContainsKey("subscription_description") Then Exit Sub
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
  End Sub

  ''' <summary>
  ''' Rebuilds m_htOptions from scratch on every call, so keys whose controls are cleared or skipped
  ''' do not carry over from an earlier build.
  ''' </summary>
  Private Sub BuildOptionsHashTable()
    Me.m_htOptions = New Hashtable()
    Me.m_htOptions("use_login") = Me.chkUseUserInfo.Checked()
    Me.m_htOptions("user") = Me.txtUsername.Text
    Me.m_htOptions("remote_name") = Me.txtRemoteName.Text
    Me.m_htOptions("remote_namespace") = Me.txtNamespace.Text
    Me.m_htOptions("namespace") = Me.BuildNamespaceString()
    Me.m_htOptions("companies_list") = Me.txtCustomList.Text
    Me.m_htOptions("companies_reference") = Me.txtCustomReference.Text
    Me.m_htOptions("large_user_table") = Me.chkLargeUserSet.Checked
    Me.m_htOptions("custom_mappings") = SerializeCustomMappings(Me.lsvFieldMappingsCardHolder)
    Me.m_htOptions("enable_data_protect") = chkDataProtect.Checked
    Me.m_htOptions("open_access_port") = nudOpenAccessPort.Value
    ' Passes the data-protect flag and the current _testConnect, which is Nothing if no test
    ' connection has been made yet, to the base manager to produce the stored password value.
    Me.m_htOptions("password") = DataManagerBase.cBaseDataManager.SavePasswordField(chkDataProtect.Checked, Me.txtPassword.Text, Me._testConnect)
    Me.m_htOptions("large_data_step_size") = txtLargeDataStepSize.Text
    Me.m_htOptions("large_data_failure_count") = txtLargeDataFailureCount.Text
    Me.m_htOptions("software_events") = chkSoftwareEvents.Checked()
    Me.m_htOptions("in_memory_temp_tables") = chkInMemoryTempTables.Checked()
    Me.m_htOptions("upload_attachments") = chkUploadAttachments.Checked()
    Me.m_htOptions("occupancy_segments") = BuildChecklistToStringIDs(clbSelectedSegments)
    Me.m_htOptions("badge_types_filter") = BuildChecklistToStringIDs(clbBadgeTypes)
    Me.m_htOptions("exclude_badge_types") = chkExcludeSelectedBadges.Checked()
    Me.m_htOptions("onguard_hazard_safe_areas") = chkUseOnGuardHazardSafeAreas.Checked()
    Me.m_htOptions("only_cardholders_with_badges") = chkCardholdersWithBadges.Checked()
    Me.m_htOptions("sync_user_phone_no") = chkSyncPhoneNo.Checked()
    Me.m_htOptions("sync_user_email") = chkSyncEmail.Checked()
    Me.m_htOptions("cardholder_segment") = chkCardholderSegment.Checked()
    Me.m_htOptions("visitor_segment") = chkVisitorSegment.Checked()
    Me.m_htOptions("reader_segment") = chkSegmentReader.Checked()
    Me.m_htOptions("accesslevel_segment") = chkSegmentAccessLevel.Checked()
    Me.m_htOptions("enable_occupancy_debug") = chkOccupancyDebug.Checked
    Me.m_htOptions("sync_employee_id") = chkSyncEmployeeID.Checked
    Me.m_htOptions("get_occupancies") = chkOccupancy.Checked()
    Me.m_htOptions("ignore_empty_area") = chkIgnoreEmptyArea.Checked()
    Me.m_htOptions("get_activities") = chkActivities.Checked()
    Me.m_htOptions("new_pictures_function") = chkNewPicturesFunction.Checked()
    Me.m_htOptions("send_visitors") = chkSendVisitors.Checked()
    Me.m_htOptions("watch_list_field") = txtWatchList.Text
    Me.m_htOptions("watch_list_table") = txtWatchListTable.Text
    Me.m_htOptions("visit_host_id") = txtVisitHostID.Text
    Me.m_htOptions("visitor_id_field") = txtVisitorIDField.Text
    Me.m_htOptions("visitor_company_field") = txtVisitorCompanyField.Text
    Me.m_htOptions("badge_and_person_software_events") = chkBadgeAndPersonSoftwareEvents.Checked
    Me.m_htOptions("activity_software_events") = chkActivitySoftwareEvents.Checked
    Me.m_htOptions("download_activity_timer") = nudLastNumHours.Value
    Me.m_htOptions("ignore_last_dm_sync_hours") = chkIgnoreLastDMSyncHours.Checked
    Me.m_htOptions("send_login_activities") = chkSendLoginActivities.Checked
    Me.m_htOptions("dataconduit_source_name") = txtDataconduITSourceName.Text
    Me.m_htOptions("dataconduit_door_prefix") = txtDataconduITDoorPrefix.Text
    Me.m_htOptions("alarm_logical_source_name") = txtAlarmLogicalSourceName.Text
    Me.m_htOptions("alarm_logical_device_reader_prefix") = txtAlarmLogicalDeviceReaderPrefix.Text
    Me.m_htOptions("async_event_handling") = chkAsyncEventHandling.Checked
    Me.m_htOptions("badge_deactivation") = chkBadgeDeactivation.Checked
    Me.m_htOptions("cardholders_no_visitors") = chkCardholdersOnlyNoVisitors.Checked
    Me.m_htOptions("software_event_retry_count") = nudRetryCount.Value
    Me.m_htOptions("days_between_software_event_cleanup") = nudDaysBeforeSoftwareEventRemoval.Value
    Me.m_htOptions("delete_software_events_upon_processing") = chkDeleteSoftwareEventsUponProcessing.Checked
    Me.m_htOptions("trace_software_events_openaccess") = chkTraceSoftwareEvents.Checked
    Me.m_htOptions("legacy_api") = chkLegacy.Checked
    ' SelectedValue is the directory ID because cmbDirectory_DropDown sets ValueMember to "ID",
    ' and it is Nothing when no directory is selected.
    Me.m_htOptions("open_access_directory_id") = Me.cmbDirectory.SelectedValue()

    ' The name is taken from the selected item's ToString, so the key is left out entirely when
    ' nothing is selected.
    If Me.cmbDirectory.SelectedItem IsNot Nothing Then
      Me.m_htOptions("open_access_directory_name") = Me.cmbDirectory.SelectedItem.ToString
    End If

    Me.m_htOptions("open_access_login") = Me.radioBtnOpenAccess.Checked()

    ' Caps the thread count at 16, so a value of 20 is stored as 16.
    If Me.nudThreadCount.Value > 16 Then

      Me.m_htOptions("thread_count") = 16
    Else
      Me.m_htOptions("thread_count") = nudThreadCount.Value
    End If

    ' A page size above 100 is not capped at 100 but replaced by DEFAULT_PAGE_SIZE, so 250 is
    ' stored as DEFAULT_PAGE_SIZE and 80 stays 80. The picture query size below follows the same
    ' rule.
    If nudPageSize.Value > 100 Then
      Me.m_htOptions("page_size") = DEFAULT_PAGE_SIZE
    Else
      Me.m_htOptions("page_size") = nudPageSize.Value
    End If
    If nudPictureQuerySize.Value > 100 Then
      Me.m_htOptions("picture_query_size") = DEFAULT_PAGE_SIZE
    Else
      Me.m_htOptions("picture_query_size") = nudPictureQuerySize.Value
    End If
    Me.m_htOptions("sync_fingerprints_from_onguard") = chkSyncFingerprintsFromOnGuard.Checked
    Me.m_htOptions("fingerprint_type_ids") = txtFingerprintTypeIDs.Text
    Me.m_htOptions("dont_send_access_grant_or_deny") = chkDontSendAccessGrantOrDeny.Checked
    Me.m_htOptions("subscribe_to_soft_apb_events") = chkSoftAPBEvents.Checked


    ' The control call fills this set with the cardholder custom field IDs that have mapping
    ' enabled. The loop then joins them with commas, so {"3","8"} becomes "3,8" and an empty set
    ' gives "".
    Dim customFieldsCardHolder As New System.Collections.Generic.HashSet(Of String)
    Me.m_htOptions("customFields") = Me.GetDictionaryOfCustomFields(Me.ctlCustomFields, customFieldsCardHolder)

    Dim str As New System.Text.StringBuilder
    If customFieldsCardHolder.Count > 0 Then
      For Each fieldID As String In customFieldsCardHolder
        str.Append(fieldID)
        If fieldID IsNot customFieldsCardHolder.Last() Then
          str.Append(",")
        End If
      Next
    End If
    Me.m_htOptions("customFieldsMappingEnabled") = str.ToString()

    ' Badge custom fields are collected without the ID set, so only the cardholder fields produce
    ' a customFieldsMappingEnabled value.
    Me.m_htOptions("customBadgeFields") = Me.GetDictionaryOfCustomFields(Me.ctlOnguardCustomBadgeFields, Nothing)
    Me.m_htOptions("filter_active_cardholders") = Me.chkFilterActiveBadge.Checked
    Me.m_htOptions("filter_expired_cardholders") = Me.chkFilterExpiredBadges.Checked
    Me.m_htOptions("filter_active_cardholders_days") = Me.nudFilterExpiredDateDays.Value
    Me.m_htOptions("check_heartbeat") = Me.chkCheckHeartbeat.Checked
    Me.m_htOptions("enable_record_deletion") = Me.chkDeleteRecords.Checked
    Me.m_htOptions("request_timeout") = Me.nudTimeout.Value

    Me.m_htOptions("enable_vehicle_mappings") = Me.chkEnableVehiclesFromBadgeTypes.Checked
    Me.m_htOptions("vehicle_types_filter") = BuildChecklistToStringIDs(clbVehicleBadgeTypes)
    Me.m_htOptions("vehicle_lic_plate_field") = Me.txtVehicleLicPlate.Text
    Me.m_htOptions("vehicle_type_field") = Me.txtVehicleType.Text
    Me.m_htOptions("vehicle_id_field") = Me.txtVehicleID.Text
    Me.m_htOptions("vehicle_company_name") = Me.txtVehicleCompanyName.Text

    Me.m_htOptions("enable_user_gender_mappings") = chkEnableUserGenderSync.Checked
    Me.m_htOptions("gender_field") = txtUserGenderField.Text.Trim()
    Me.m_htOptions("value_male") = txtUserGenderFieldMale.Text.Trim()
    Me.m_htOptions("value_female") = txtUserGenderFieldFemale.Text.Trim()

    ' The check is case-insensitive, so "My xpressentry sub" passes. On failure every other option
    ' is already in the table but subscription_description is missing, which is exactly what
    ' btnOK_Click tests before closing.
    If txtSubName.Text.ToLower.Contains("xpressentry") = False Then
      MsgBox("Subscription Description must contain XPressEntry in name")
      Exit Sub
    End If
    Me.m_htOptions("subscription_description") = txtSubName.Text

  End Sub

  ''' <summary>
  ''' Prefixes the remote machine when one is given, so remote "srv" with namespace "root\x" gives
  ''' "\\srv\root\x", and an empty namespace falls back to DEFAULT_NAMESPACE. It also refreshes the
  ''' full-namespace label as a side effect.
  ''' </summary>
  Private Function BuildNamespaceString() As String
    Dim sRet As String = ""

    If txtRemoteName.Text <> "" Then sRet = "\\" & txtRemoteName.Text & "\"
    If txtNamespace.Text = "" Then
      sRet &= DEFAULT_NAMESPACE
    Else
      sRet &= txtNamespace.Text
    End If

    lblFullNamespace.Text = "Full Namespace: " & sRet
    Return sRet
  End Function

#End Region

#Region "Form Events"

  ''' <summary>
  ''' The credential boxes follow this checkbox only in DataConduit mode, because
  ''' ShowOpenAccessOrDataConduitSettings enables them unconditionally for OpenAccess.
  ''' </summary>
  Private Sub chkUseUserInfo_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseUserInfo.CheckedChanged
    Me.txtUsername.Enabled = Me.chkUseUserInfo.Checked()
    Me.txtPassword.Enabled = Me.chkUseUserInfo.Checked()
  End Sub

  ''' <summary>
  ''' Runs when the remote name or namespace text changes, so the label stays current.
  ''' </summary>
  Private Sub txtRemoteName_TextChanged(sender As Object, e As EventArgs) Handles txtRemoteName.TextChanged, txtNamespace.TextChanged
    Me.BuildNamespaceString()
  End Sub

  ''' <summary>
  ''' Keeps one manager for the life of the form and pushes freshly built options to it on every
  ''' call. Each button that talks to OnGuard therefore uses what is currently on screen, not the
  ''' values from the last test.
  ''' </summary>
  Private Sub CreateOrLoadTestConnect()
    If _testConnect Is Nothing Then
      _testConnect = New OnGuardDataManager()
    End If
    BuildOptionsHashTable()
    _testConnect.SetSettings(Me.m_htOptions, Me.m_dbConn)
  End Sub

  ''' <summary>
  ''' The mapping group is enabled only after a successful status check, so field mappings cannot be
  ''' edited until a connection works. The message prefix reflects the selected API.
  ''' </summary>
  Private Sub btnTestConnect_Click(sender As Object, e As EventArgs) Handles btnTestConnect.Click
    Cursor = Cursors.WaitCursor

    Dim sStatus As String = ""
    BuildOptionsHashTable()
    CreateOrLoadTestConnect()


    If _testConnect.GetStatus(sStatus) = True Then
      grbMappings.Enabled = True

      Dim sMessage As String = ""
      If radioBtnOpenAccess.Checked Then
        sMessage = "OpenAccess "
      Else
        sMessage = "DataConduit "
      End If

      ReportStatus(sMessage & "Connection Success")
    Else
      grbMappings.Enabled = False
      Dim sMessage As String = ""
      If radioBtnOpenAccess.Checked Then
        sMessage = "OpenAccess "
      Else
        sMessage = "DataConduit "
      End If
      ReportStatus(sMessage & "Connection Failure " & vbCrLf & sStatus)
    End If

    Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' Update paints the highlight, then it sleeps 200 ms on the UI thread before the colour and
  ''' font are put back.
  ''' </summary>
  Private Sub ReportStatus(ByVal sStatus As String)
    ' The original back colour is captured before the highlight so it can be restored afterwards.
    ' The font is rebuilt from the current family and size with only the style changed.
    Dim cOrig = lblStatus.BackColor
    lblStatus.Text = Now.ToLongTimeString() & " : " & sStatus
    lblStatus.BackColor = Color.Cyan
    lblStatus.Font = New Font(lblStatus.Font.FontFamily, lblStatus.Font.Size, FontStyle.Bold)
    Me.Update()
    Thread.Sleep(200)
    lblStatus.BackColor = cOrig
    lblStatus.Font = New Font(lblStatus.Font.FontFamily, lblStatus.Font.Size, FontStyle.Regular)
  End Sub

  ''' <summary>
  ''' Resets only the controls listed here, and all other settings keep their values. Assigning
  ''' txtNamespace fires its TextChanged handler, which refreshes the full-namespace label, and
  ''' unchecking chkLargeUserSet disables its two text boxes through its handler.
  ''' </summary>
  Private Sub btnDefaults_Click(sender As Object, e As EventArgs) Handles btnDefaults.Click
    Me.txtRemoteName.Text = ""
    Me.txtNamespace.Text = DEFAULT_NAMESPACE
    Me.txtCustomList.Text = DEFAULT_COMPANIES_LIST
    Me.txtCustomReference.Text = DEFAULT_COMPANIES_REFERENCE
    Me.txtVisitHostID.Text = ""
    Me.txtVisitorCompanyField.Text = ""
    Me.txtWatchList.Text = ""
    Me.txtWatchListTable.Text = ""
    Me.chkInMemoryTempTables.Checked = True
    Me.chkLargeUserSet.Checked = False
    Me.chkSendLoginActivities.Checked = False
    Me.chkSoftwareEvents.Checked = True
    Me.chkUseOnGuardHazardSafeAreas.Checked = True
    Me.chkCardholdersWithBadges.Checked = False
    Me.chkSyncPhoneNo.Checked = False
    Me.chkSyncEmail.Checked = False
    Me.chkCardholderSegment.Checked = False
    Me.chkVisitorSegment.Checked = False
    Me.chkNewPicturesFunction.Checked = False
    Me.chkActivitySoftwareEvents.Checked = True
    Me.chkBadgeAndPersonSoftwareEvents.Checked = True
    Me.nudLastNumHours.Value = 16
    Me.nudThreadCount.Value = 5
    Me.nudPageSize.Value = 100
    Me.nudPictureQuerySize.Value = 100
    txtDataconduITSourceName.Text = ""
    txtDataconduITDoorPrefix.Text = ""
    Me.chkAsyncEventHandling.Checked = True
    Me.chkBadgeDeactivation.Checked = True
    Me.chkCardholdersOnlyNoVisitors.Checked = False
    Me.chkSyncFingerprintsFromOnGuard.Checked = False
    Me.txtFingerprintTypeIDs.Text = ""
    Me.chkDontSendAccessGrantOrDeny.Checked = False
    Me.chkSoftAPBEvents.Checked = False
    Me.chkOccupancyDebug.Checked = False
    Me.chkDataProtect.Checked = True
    Me.chkDeleteRecords.Checked = True

    Me.chkEnableVehiclesFromBadgeTypes.Checked = False
    txtVehicleLicPlate.Text = "SSNO"
    txtVehicleType.Text = "ADDRESS"
    txtVehicleID.Text = "MIDNAME"
    txtVehicleCompanyName.Text = DEFAULT_COMPANIES_REFERENCE

    chkEnableUserGenderSync.Checked = False
    txtUserGenderField.Text = ""
    txtUserGenderFieldMale.Text = ""
    txtUserGenderFieldFemale.Text = ""
  End Sub

  ''' <summary>
  ''' Any exception from the field query is swallowed, leaving lstFields Nothing. In that case the
  ''' source combo keeps its previous items instead of being cleared.
  ''' </summary>
  Private Sub BuildCardholderMappings()
    Me.CreateOrLoadTestConnect()
    Dim lstFields As List(Of String) = Nothing
    Try
      lstFields = _testConnect.GetCardholderFields()
    Catch ex As Exception
    End Try
    If lstFields IsNot Nothing Then
      Me.cboSourceFields.Items.Clear()
      For Each sField As String In lstFields
        Me.cboSourceFields.Items.Add(sField)
      Next
    End If
  End Sub

  Private Sub btnRefreshMappings_Click(sender As Object, e As EventArgs) Handles btnRefreshMappings.Click
    BuildCardholderMappings()
  End Sub

  ''' <summary>
  ''' Each destination field may be mapped only once, while the same source field may feed several
  ''' destinations.
  ''' </summary>
  Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
    If Me.cboSourceFields.Text = "" OrElse Me.cboDestinationFields.Text = "" Then
      MsgBox("Select a source AND a destination please")
      Exit Sub
    End If
    Dim foundLSV As ListViewItem = Nothing
    If Me.FindDestinationKey(Me.cboDestinationFields.Text, foundLSV) = False Then
      Dim lsv As New ListViewItem(Me.cboSourceFields.Text)
      lsv.SubItems.Add(Me.cboDestinationFields.Text)
      Me.lsvFieldMappingsCardHolder.Items.Add(lsv)
    Else
      MsgBox("Destination Field Already Mapped")
    End If
  End Sub

  ''' <summary>
  ''' Compares the destination column (sub-item 1) by exact, case-sensitive text and returns on the
  ''' first match. itemFound is left unchanged when nothing matches.
  ''' </summary>
  Private Function FindDestinationKey(ByVal sKey As String, ByRef itemFound As ListViewItem) As Boolean
    Dim bRet As Boolean = False
    For Each itmLsv As ListViewItem In Me.lsvFieldMappingsCardHolder.Items
      If itmLsv.SubItems(1).Text = sKey Then
        bRet = True
        itemFound = itmLsv
        Return True
      End If
    Next
    Return bRet
  End Function

  Private Sub lsvFieldMappingsCardHolder_Resize(sender As Object, e As EventArgs) Handles lsvFieldMappingsCardHolder.Resize
    ' Every column is set to half the list width minus 2, so a width of 400 gives 198 per column.
    Dim w = CInt(Me.lsvFieldMappingsCardHolder.Width / 2 - 2)
    For Each colHeader As ColumnHeader In Me.lsvFieldMappingsCardHolder.Columns
      colHeader.Width = w
    Next
  End Sub

  ''' <summary>
  ''' Passing no connection makes GetLocalTableStructure open one and hand it back by reference, so
  ''' it is disposed here. Because a failed query still returns an empty table, a failure clears the
  ''' combo rather than leaving it untouched.
  ''' </summary>
  Private Sub FillComboWithLocalColumns(ByRef cbo As ComboBox, sTableName As String)
    Dim conn As System.Data.Common.DbConnection = Nothing
    Dim dt As DataTable = Me.GetLocalTableStructure(sTableName, conn)
    If conn IsNot Nothing Then conn.Dispose()
    If dt IsNot Nothing Then
      cbo.Items.Clear()
      For Each col As DataColumn In dt.Columns
        cbo.Items.Add(col.ColumnName)
      Next
    End If
  End Sub

  ''' <summary>
  ''' An empty or Nothing mapping string leaves the list as it is. Otherwise the list is replaced by
  ''' the source and destination pairs in the order OnGuardTableMapping indexes them.
  ''' </summary>
  Private Sub DeSerializeCustomMappings(ByRef lsvFieldMappingsCardHolder As ListView, sMappings As String)
    If String.IsNullOrEmpty(sMappings) = False Then
      Dim tblMap As New OnGuardTableMapping(sMappings)
      lsvFieldMappingsCardHolder.Items.Clear()
      For nIndex As Integer = 0 To tblMap.getSize() - 1
        Dim lsv As New ListViewItem(tblMap.getSource(nIndex))
        lsv.SubItems.Add(tblMap.getDestination(nIndex))
        lsvFieldMappingsCardHolder.Items.Add(lsv)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Writes each row as source then destination, flattened into one comma list. Rows (A→X) and
  ''' (B→Y) give "A,X,B,Y", and an empty list gives "".
  ''' </summary>
  Private Function SerializeCustomMappings(lsvFieldMappingsCardHolder As ListView) As String
    Dim sMap As String = ""
    For Each itmLSV As ListViewItem In lsvFieldMappingsCardHolder.Items
      sMap &= itmLSV.SubItems(0).Text & "," & itmLSV.SubItems(1).Text & ","
    Next
    Return sMap.TrimEnd(",")
  End Function
#End Region

#Region "Helpers"

  ''' <summary>
  ''' LIMIT 0 returns no rows, so only the column schema is loaded into the table. Errors are
  ''' swallowed and an empty table is returned. The reader is disposed here, but the connection
  ''' belongs to the caller.
  ''' </summary>
  Private Function GetLocalTableStructure(ByVal sTable As String, Optional ByRef conn As System.Data.Common.DbConnection = Nothing) As DataTable
    Dim dtRet As New DataTable
    Dim dtr As System.Data.Common.DbDataReader = Nothing
    Try
      If conn Is Nothing Then
        conn = m_dbConn.CreateDbConnection()
        conn.Open()
      End If
      dtr = m_dbConn.NewDbCommand("SELECT * FROM " & sTable & " LIMIT 0", conn).ExecuteReader()
      dtRet.Load(dtr)
    Catch ex As Exception

    Finally
      If dtr IsNot Nothing Then dtr.Dispose()
    End Try


    Return dtRet
  End Function
#End Region

#Region "Occupancy"

  ''' <summary>
  ''' The step-size and failure-count boxes are editable only while the large-user-set option is on.
  ''' </summary>
  Private Sub chkLargeUserSet_CheckedChanged(sender As Object, e As EventArgs) Handles chkLargeUserSet.CheckedChanged
    If Me.chkLargeUserSet.Checked = True Then
      Me.txtLargeDataStepSize.Enabled = True
      Me.txtLargeDataFailureCount.Enabled = True
    Else
      Me.txtLargeDataStepSize.Enabled = False
      Me.txtLargeDataFailureCount.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' The list is cleared before the query, so a failed segment fetch leaves it empty. Each returned
  ''' segment is pre-checked when its ID is in m_lstSegments, which keeps an earlier selection.
  ''' </summary>
  Private Sub btnUpdateSegmentList_Click(sender As Object, e As EventArgs) Handles btnUpdateSegmentList.Click
    Me.clbSelectedSegments.Items.Clear()
    Me.CreateOrLoadTestConnect()
    Dim sStatus As String = ""
    Dim lstSegs As List(Of ItemWithID) = Nothing
    If Me._testConnect.GetAndUpdateSegmentsList(lstSegs, Nothing, sStatus) = True Then
      For Each itm As ItemWithID In lstSegs
        Me.clbSelectedSegments.Items.Add(itm, m_lstSegments.Contains(CInt(itm.ID)))
      Next
    End If
  End Sub

#End Region

#Region "Pictures"
  ''' <summary>
  ''' Only users that are not deleted and have an external ID are sent for the picture check.
  ''' NullToString turns a null external_id into "".
  ''' </summary>
  Private Sub btnCheckPictures_Click(sender As Object, e As EventArgs) Handles btnCheckPictures.Click
    If MsgBox("This will check all users against the OnGuard system and see if their pictures are up to date. This can take a while", vbYesNo, "Are you Sure?") <> vbYes Then
      Exit Sub
    End If
    Dim sStatus As String = ""
    Me.CreateOrLoadTestConnect()
    If Me._testConnect.GetStatus(sStatus) = True Then
      Dim sSQL As String = "SELECT external_id from users where deleted_at IS NULL and external_id IS NOT NULL"

      Dim dr As DataRowCollection = Me.m_dbConn.GetDataRowsBySQL(sSQL, Nothing, Nothing, sStatus)
      Dim lstIDs As New List(Of String)
      For Each r As DataRow In dr
        lstIDs.Add(modGeneral.NullToString(r("external_id"), ""))
      Next
      If Me._testConnect.CheckForUpdatedPicturesAndUpdate(lstIDs, sStatus) = True Then
        MsgBox("Success " & vbCrLf & sStatus)
      Else
        MsgBox("Failure:" & vbCrLf & sStatus)
      End If
    Else
      MsgBox("Error Connecting: " & sStatus)
    End If
  End Sub

  ''' <summary>
  ''' UpdateAllPictures takes no status argument, so the message shows the status text left by
  ''' GetStatus.
  ''' </summary>
  Private Sub btnFullPicturesUpdate_Click(sender As Object, e As EventArgs) Handles btnFullPicturesUpdate.Click
    If MsgBox("This will grab ALL pictures from OnGuard. This can take a while", vbYesNo, "Are you Sure?") <> vbYes Then
      Exit Sub
    End If
    Dim sStatus As String = ""
    Me.CreateOrLoadTestConnect()
    If Me._testConnect.GetStatus(sStatus) = True Then
      If Me._testConnect.UpdateAllPictures() = True Then
        MsgBox("Success " & vbCrLf & sStatus)
      Else
        MsgBox("Failure:" & vbCrLf & sStatus)
      End If
    Else
      MsgBox("Error Connecting: " & sStatus)
    End If
  End Sub
#End Region

#Region "Open Access Events"

  ''' <summary>
  ''' A new cOpenAccess is built on every drop-down, using the remote name as host together with the
  ''' port, trace flag and timeout on the form. The list is bound with Name shown and ID as the
  ''' value that BuildOptionsHashTable later stores.
  ''' </summary>
  Private Sub cmbDirectory_DropDown(sender As Object, e As EventArgs) Handles cmbDirectory.DropDown
    Dim status As String = ""

    Me.m_openAccess = New cOpenAccess(Me.txtRemoteName.Text, nudOpenAccessPort.Value.ToString, chkTraceSoftwareEvents.Checked, Convert.ToInt32(nudTimeout.Value), "XPressEntry Watcher")
    Dim lstDirectories As List(Of ItemWithID) = Me.m_openAccess.GetDirectories(status)
    If lstDirectories Is Nothing OrElse status IsNot "" Then
      ReportStatus("Error loading Directories. " & status)
    Else
      Me.cmbDirectory.DisplayMember = "Name"
      Me.cmbDirectory.ValueMember = "ID"
      Me.cmbDirectory.DataSource = lstDirectories
    End If
  End Sub


  ''' <summary>
  ''' Runs whenever this button is checked or unchecked, and always passes False without looking at
  ''' its own Checked state.
  ''' </summary>
  Private Sub radioBtnDataConduit_CheckedChanged(sender As Object, e As EventArgs) Handles radioBtnDataConduit.CheckedChanged
    Me.ShowOpenAccessOrDataConduitSettings(False)
  End Sub

  ''' <summary>
  ''' Runs whenever this button is checked or unchecked, and always passes True without looking at
  ''' its own Checked state.
  ''' </summary>
  Private Sub radioBtnOpenAccess_CheckedChanged(sender As Object, e As EventArgs) Handles radioBtnOpenAccess.CheckedChanged
    Me.ShowOpenAccessOrDataConduitSettings(True)
  End Sub

  ''' <summary>
  ''' Switches which controls can be edited: the DataConduit group, the user-info option and async
  ''' handling for one mode, and the directory, paging, thread and OpenAccess controls for the
  ''' other.
  ''' </summary>
  Private Sub ShowOpenAccessOrDataConduitSettings(bOpenAccess As Boolean)
    Me.chkUseUserInfo.Enabled = Not bOpenAccess
    Me.chkAsyncEventHandling.Enabled = Not bOpenAccess
    Me.grpboxDataConduit.Enabled = Not bOpenAccess

    Me.cmbDirectory.Enabled = bOpenAccess
    Me.LblDirectory.Enabled = bOpenAccess
    Me.lblPageSize.Enabled = bOpenAccess
    Me.lblNumThreads.Enabled = bOpenAccess
    Me.nudPageSize.Enabled = bOpenAccess
    Me.nudPictureQuerySize.Enabled = bOpenAccess
    Me.grpboxOpenAccess.Enabled = bOpenAccess

    Me.nudThreadCount.Enabled = bOpenAccess

    ' OpenAccess always needs the credentials, while DataConduit enables them only when
    ' chkUseUserInfo is checked.
    If bOpenAccess Then
      Me.txtUsername.Enabled = bOpenAccess
      Me.txtPassword.Enabled = bOpenAccess
    Else
      Me.txtUsername.Enabled = Me.chkUseUserInfo.Checked()
      Me.txtPassword.Enabled = Me.chkUseUserInfo.Checked()
    End If
  End Sub

  ''' <summary>
  ''' The removal-delay setting is disabled while events are deleted as soon as they are processed.
  ''' </summary>
  Private Sub chkDeleteSoftwareEventsUponProcessing_CheckedChanged(sender As Object, e As EventArgs) Handles chkDeleteSoftwareEventsUponProcessing.CheckedChanged
    Me.nudDaysBeforeSoftwareEventRemoval.Enabled = Not Me.chkDeleteSoftwareEventsUponProcessing.Checked
  End Sub

#End Region

#Region "CustomFields"

  ''' <summary>
  ''' The HashSet is filled by the control when one is given. Callers pass Nothing when they do not
  ''' need the field IDs.
  ''' </summary>
  Private Function GetDictionaryOfCustomFields(ctl As ctlOnguardCustomFields, ByRef lstConvertCustomIDtoValue As HashSet(Of String)) As Hashtable
    Return ctl.GetDictionaryOfCustomFields(lstConvertCustomIDtoValue)
  End Function

#End Region

  ''' <summary>
  ''' The day count and its label are editable only while expired-badge filtering is on.
  ''' </summary>
  Private Sub chkFilterExpiredBadges_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterExpiredBadges.CheckedChanged
    Me.lblExpiredDate.Enabled = Me.chkFilterExpiredBadges.Checked
    Me.nudFilterExpiredDateDays.Enabled = Me.chkFilterExpiredBadges.Checked
  End Sub

End Class
