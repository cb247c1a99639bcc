' Fills the setup form's controls from the saved option table m_htOptions when the form loads, so
' the dialog shows each stored setting or a built-in default. Most options follow one pattern: if
' the key exists, its value is converted with CBool, CStr, CDec or CType and written to a control;
' otherwise a fixed default is written. Integer filter lists, directory details and custom field
' tables are parsed into fields that later steps of the same handler read. That makes the order
' matter: the filters must exist before the segment and badge-type lists are filled from m_dbConn.
' The handler ends by loading the test connection, the destination column combo, user-defined
' fields and the two custom field controls.
#Region "Imports"

Imports System.Security.Permissions
Imports Ralvaria.Utilities
Imports System.Collections.Generic
Imports Ralvaria.DM.CLOAX
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports System.Linq
Imports Ralvaria.Models
Imports DataManagerBase
Imports Ralvaria.Forms

#End Region

Partial Public Class frmOnGuardDataSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per form load and only reads m_htOptions. Nothing here writes back to the table,
    ''' so changes made in the controls are not persisted by this handler.
    ''' </summary>
    Private Sub frmOnGuardDataSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A missing table is replaced by an empty one, so every ContainsKey check below is false
        ' and every control gets its default instead of raising a null reference.
        If (m_htOptions Is Nothing) Then
            m_htOptions = New Hashtable
        End If

        ' The stored value is converted, not type-checked. A value such as "True" or a Boolean
        ' converts, but a string CType cannot parse, such as "yes", raises InvalidCastException
        ' and stops the load partway through.
        If (m_htOptions.ContainsKey("use_login")) Then
            chkUseUserInfo.Checked = CType(m_htOptions("use_login"), Boolean)
        Else
            chkUseUserInfo.Checked = False
        End If

        If (m_htOptions.ContainsKey("user")) Then
            txtUsername.Text = CStr(m_htOptions("user"))
        Else
            txtUsername.Text = ""
        End If

        If (m_htOptions.ContainsKey("open_access_port")) Then
            ' The Object value is converted implicitly to Decimal. A NumericUpDown raises
            ' ArgumentOutOfRangeException when the value falls outside its Minimum and Maximum,
            ' and this applies to every nud assignment in this handler.
            nudOpenAccessPort.Value = m_htOptions("open_access_port")
        Else
            nudOpenAccessPort.Value = 8080
        End If

        ' The data-protect checkbox must be set before the password is loaded, because its Checked
        ' state is passed into LoadPasswordField on the next branch.
        If (m_htOptions.ContainsKey("enable_data_protect")) Then
            chkDataProtect.Checked = CBool(m_htOptions("enable_data_protect"))
        Else
            chkDataProtect.Checked = True
        End If

        If (m_htOptions.ContainsKey("password")) Then
            ' The stored password goes through cBaseDataManager.LoadPasswordField with the
            ' protection flag and _testConnect as they stand at this point.
            ' CreateOrLoadTestConnect only runs near the end of this handler.
            txtPassword.Text = cBaseDataManager.LoadPasswordField(chkDataProtect.Checked, CStr(m_htOptions("password")), _testConnect)
        Else
            txtPassword.Text = ""
        End If

        If (m_htOptions.ContainsKey("remote_name")) Then
            txtRemoteName.Text = CStr(m_htOptions("remote_name"))
        Else
            txtRemoteName.Text = ""
        End If

        If (m_htOptions.ContainsKey("remote_namespace")) Then
            txtNamespace.Text = CStr(m_htOptions("remote_namespace"))
        Else
            ' The namespace and both company fields fall back to the DEFAULT_ constants rather
            ' than to empty strings, so a fresh configuration opens with usable values already
            ' filled in.
            txtNamespace.Text = DEFAULT_NAMESPACE
        End If

        If (m_htOptions.ContainsKey("companies_list")) Then
            txtCustomList.Text = CStr(m_htOptions("companies_list"))
        Else
            txtCustomList.Text = DEFAULT_COMPANIES_LIST
        End If

        If (m_htOptions.ContainsKey("companies_reference")) Then
            txtCustomReference.Text = CStr(m_htOptions("companies_reference"))
        Else
            txtCustomReference.Text = DEFAULT_COMPANIES_REFERENCE
        End If

        If (m_htOptions.ContainsKey("software_events")) Then
            chkSoftwareEvents.Checked = CBool(m_htOptions("software_events"))
        Else
            chkSoftwareEvents.Checked = True
        End If

        If (m_htOptions.ContainsKey("onguard_hazard_safe_areas")) Then
            chkUseOnGuardHazardSafeAreas.Checked = CBool(m_htOptions("onguard_hazard_safe_areas"))
        Else
            chkUseOnGuardHazardSafeAreas.Checked = True
        End If

        If (m_htOptions.ContainsKey("large_user_table")) Then
            chkLargeUserSet.Checked = CBool(m_htOptions("large_user_table"))
        Else
            chkLargeUserSet.Checked = False
        End If

        ' The large-data step size and failure count are kept as free text. Nothing here checks
        ' that they are numeric; the defaults render as "20000" and "3".
        If (m_htOptions.ContainsKey("large_data_step_size")) Then
            txtLargeDataStepSize.Text = CStr(m_htOptions("large_data_step_size"))
        Else
            txtLargeDataStepSize.Text = CStr(20000)
        End If

        If (m_htOptions.ContainsKey("large_data_failure_count")) Then
            txtLargeDataFailureCount.Text = CStr(m_htOptions("large_data_failure_count"))
        Else
            txtLargeDataFailureCount.Text = CStr(3)
        End If

        If (m_htOptions.ContainsKey("in_memory_temp_tables")) Then
            chkInMemoryTempTables.Checked = CBool(m_htOptions("in_memory_temp_tables"))
        Else
            chkInMemoryTempTables.Checked = True
        End If

        If (m_htOptions.ContainsKey("upload_attachments")) Then
            chkUploadAttachments.Checked = CBool(m_htOptions("upload_attachments"))
        Else
            chkUploadAttachments.Checked = False
        End If

        ' The segment and badge-type filters are parsed into integer lists here because the
        ' checked list boxes filled further down use them to decide which rows start ticked.
        ' Missing keys give empty lists, so nothing is pre-ticked.
        If (m_htOptions.ContainsKey("occupancy_segments")) Then
            m_lstSegments = ParseLstOfIntegers(CStr(m_htOptions("occupancy_segments")))
        Else
            m_lstSegments = New List(Of Integer)
        End If

        If (m_htOptions.ContainsKey("badge_types_filter")) Then
            m_lstBadgeTypes = ParseLstOfIntegers(CStr(m_htOptions("badge_types_filter")))
        Else
            m_lstBadgeTypes = New List(Of Integer)
        End If

        If (m_htOptions.ContainsKey("exclude_badge_types")) Then
            chkExcludeSelectedBadges.Checked = CBool(m_htOptions("exclude_badge_types"))
        Else
            chkExcludeSelectedBadges.Checked = False
        End If

        If (m_htOptions.ContainsKey("only_cardholders_with_badges")) Then
            chkCardholdersWithBadges.Checked = CBool(m_htOptions("only_cardholders_with_badges"))
        Else
            chkCardholdersWithBadges.Checked = False
        End If

        If (m_htOptions.ContainsKey("cardholder_segment")) Then
            chkCardholderSegment.Checked = CBool(m_htOptions("cardholder_segment"))
        Else
            chkCardholderSegment.Checked = False
        End If

        If (m_htOptions.ContainsKey("visitor_segment")) Then
            chkVisitorSegment.Checked = CBool(m_htOptions("visitor_segment"))
        Else
            chkVisitorSegment.Checked = False
        End If

        If (m_htOptions.ContainsKey("accesslevel_segment")) Then
            chkSegmentAccessLevel.Checked = CBool(m_htOptions("accesslevel_segment"))
        Else
            chkSegmentAccessLevel.Checked = False
        End If

        If (m_htOptions.ContainsKey("reader_segment")) Then
            chkSegmentReader.Checked = CBool(m_htOptions("reader_segment"))
        Else
            chkSegmentReader.Checked = False
        End If

        If (m_htOptions.ContainsKey("get_occupancies")) Then
            chkOccupancy.Checked = CBool(m_htOptions("get_occupancies"))
        Else
            chkOccupancy.Checked = True
        End If

        If (m_htOptions.ContainsKey("ignore_empty_area")) Then
            chkIgnoreEmptyArea.Checked = CBool(m_htOptions("ignore_empty_area"))
        Else
            chkIgnoreEmptyArea.Checked = True
        End If

        If (m_htOptions.ContainsKey("get_activities")) Then
            chkActivities.Checked = CBool(m_htOptions("get_activities"))
        Else
            chkActivities.Checked = False
        End If

        If (m_htOptions.ContainsKey("new_pictures_function")) Then
            chkNewPicturesFunction.Checked = CBool(m_htOptions("new_pictures_function"))
        Else
            chkNewPicturesFunction.Checked = True
        End If

        If (m_htOptions.ContainsKey("send_visitors")) Then
            chkSendVisitors.Checked = CBool(m_htOptions("send_visitors"))
        Else
            chkSendVisitors.Checked = False
        End If

        If (m_htOptions.ContainsKey("watch_list_field")) Then
            txtWatchList.Text = CStr(m_htOptions("watch_list_field"))
        Else
            txtWatchList.Text = ""
        End If

        If (m_htOptions.ContainsKey("watch_list_table")) Then
            txtWatchListTable.Text = CStr(m_htOptions("watch_list_table"))
        Else
            txtWatchListTable.Text = ""
        End If

        If (m_htOptions.ContainsKey("visit_host_id")) Then
            txtVisitHostID.Text = CStr(m_htOptions("visit_host_id"))
        Else
            txtVisitHostID.Text = ""
        End If

        If (m_htOptions.ContainsKey("visitor_id_field")) Then
            txtVisitorIDField.Text = CStr(m_htOptions("visitor_id_field"))
        Else
            txtVisitorIDField.Text = ""
        End If

        If (m_htOptions.ContainsKey("visitor_company_field")) Then
            txtVisitorCompanyField.Text = CStr(m_htOptions("visitor_company_field"))
        Else
            txtVisitorCompanyField.Text = ""
        End If

        If (m_htOptions.ContainsKey("badge_and_person_software_events")) Then
            chkBadgeAndPersonSoftwareEvents.Checked = CBool(m_htOptions("badge_and_person_software_events"))
        Else
            chkBadgeAndPersonSoftwareEvents.Checked = True
        End If
        If (m_htOptions.ContainsKey("activity_software_events")) Then
            chkActivitySoftwareEvents.Checked = CBool(m_htOptions("activity_software_events"))
        Else
            chkActivitySoftwareEvents.Checked = True
        End If
        ' The activity window defaults to 16 hours when no value was saved.
        If (m_htOptions.ContainsKey("download_activity_timer")) Then
            nudLastNumHours.Value = CDec(m_htOptions("download_activity_timer"))
        Else
            nudLastNumHours.Value = 16
        End If
        If (m_htOptions.ContainsKey("ignore_last_dm_sync_hours")) Then
            chkIgnoreLastDMSyncHours.Checked = CBool(m_htOptions("ignore_last_dm_sync_hours"))
        Else
            chkIgnoreLastDMSyncHours.Checked = False
        End If
        If (m_htOptions.ContainsKey("send_login_activities")) Then
            chkSendLoginActivities.Checked = CBool(m_htOptions("send_login_activities"))
        Else
            chkSendLoginActivities.Checked = False
        End If
        If (m_htOptions.ContainsKey("dataconduit_source_name")) Then
            txtDataconduITSourceName.Text = CStr(m_htOptions("dataconduit_source_name"))
        Else
            txtDataconduITSourceName.Text = ""
        End If
        If (m_htOptions.ContainsKey("dataconduit_door_prefix")) Then
            txtDataconduITDoorPrefix.Text = CStr(m_htOptions("dataconduit_door_prefix"))
        Else
            txtDataconduITDoorPrefix.Text = ""
        End If
        If (m_htOptions.ContainsKey("alarm_logical_source_name")) Then
            txtAlarmLogicalSourceName.Text = CStr(m_htOptions("alarm_logical_source_name"))
        Else
            txtAlarmLogicalSourceName.Text = ""
        End If
        If (m_htOptions.ContainsKey("alarm_logical_device_reader_prefix")) Then
            txtAlarmLogicalDeviceReaderPrefix.Text = CStr(m_htOptions("alarm_logical_device_reader_prefix"))
        Else
            txtAlarmLogicalDeviceReaderPrefix.Text = ""
        End If

        If (m_htOptions.ContainsKey("async_event_handling")) Then
            chkAsyncEventHandling.Checked = CType(m_htOptions("async_event_handling"), Boolean)
        Else
            chkAsyncEventHandling.Checked = True
        End If

        If (m_htOptions.ContainsKey("badge_deactivation")) Then
            chkBadgeDeactivation.Checked = CType(m_htOptions("badge_deactivation"), Boolean)
        Else
            chkBadgeDeactivation.Checked = True
        End If
        If (m_htOptions.ContainsKey("cardholders_no_visitors")) Then
            chkCardholdersOnlyNoVisitors.Checked = CType(m_htOptions("cardholders_no_visitors"), Boolean)
        Else
            chkCardholdersOnlyNoVisitors.Checked = False
        End If
        ' The retry count and cleanup interval default to 3 and 1.
        If (m_htOptions.ContainsKey("software_event_retry_count")) Then
            nudRetryCount.Value = CType(m_htOptions("software_event_retry_count"), Decimal)
        Else
            nudRetryCount.Value = 3
        End If
        If (m_htOptions.ContainsKey("days_between_software_event_cleanup")) Then
            nudDaysBeforeSoftwareEventRemoval.Value = CType(m_htOptions("days_between_software_event_cleanup"), Decimal)
        Else
            nudDaysBeforeSoftwareEventRemoval.Value = 1
        End If
        If (m_htOptions.ContainsKey("delete_software_events_upon_processing")) Then
            chkDeleteSoftwareEventsUponProcessing.Checked = CBool(m_htOptions("delete_software_events_upon_processing"))
        Else
            chkDeleteSoftwareEventsUponProcessing.Checked = True
        End If

        ' The directory ID and name are only collected into locals here. They are consumed
        ' together when the directory combo is built after the custom field tables are read.
        Dim strDirectoryID As String
        If (m_htOptions.ContainsKey("open_access_directory_id")) Then
            strDirectoryID = CStr(m_htOptions("open_access_directory_id"))
        Else
            strDirectoryID = ""
        End If

        Dim strDirectoryName As String
        If (m_htOptions.ContainsKey("open_access_directory_name")) Then
            strDirectoryName = CStr(m_htOptions("open_access_directory_name"))
        Else
            strDirectoryName = ""
        End If

        ' A stored flag selects exactly one radio button and switches the visible settings to
        ' match. When the key is absent, both radios are cleared and
        ' ShowOpenAccessOrDataConduitSettings is not called, so the panels keep their designer
        ' state.
        If (m_htOptions.ContainsKey("open_access_login")) Then
            If (CBool(m_htOptions("open_access_login")) = True) Then
                radioBtnOpenAccess.Checked = True
                ShowOpenAccessOrDataConduitSettings(True)
            Else
                radioBtnDataConduit.Checked = True
                ShowOpenAccessOrDataConduitSettings(False)
            End If
        Else
            radioBtnDataConduit.Checked = False
            radioBtnOpenAccess.Checked = False
        End If

        ' The thread count, page size and picture query size default to 5, 100 and 100.
        If (m_htOptions.ContainsKey("thread_count")) Then
            nudThreadCount.Value = CType(m_htOptions("thread_count"), Decimal)
        Else
            nudThreadCount.Value = 5
        End If

        If (m_htOptions.ContainsKey("page_size")) Then
            nudPageSize.Value = CType(m_htOptions("page_size"), Decimal)
        Else
            nudPageSize.Value = 100
        End If

        If (m_htOptions.ContainsKey("picture_query_size")) Then
            nudPictureQuerySize.Value = CType(m_htOptions("picture_query_size"), Decimal)
        Else
            nudPictureQuerySize.Value = 100
        End If

        If (m_htOptions.ContainsKey("sync_fingerprints_from_onguard")) Then
            chkSyncFingerprintsFromOnGuard.Checked = CType(m_htOptions("sync_fingerprints_from_onguard"), Boolean)
        Else
            chkSyncFingerprintsFromOnGuard.Checked = False
        End If

        If (m_htOptions.ContainsKey("fingerprint_type_ids")) Then
            txtFingerprintTypeIDs.Text = CType(m_htOptions("fingerprint_type_ids"), String)
        Else
            txtFingerprintTypeIDs.Text = ""
        End If

        If (m_htOptions.ContainsKey("sync_user_phone_no")) Then
            chkSyncPhoneNo.Checked = CType(m_htOptions("sync_user_phone_no"), Boolean)
        Else
            chkSyncPhoneNo.Checked = False
        End If

        If (m_htOptions.ContainsKey("sync_user_email")) Then
            chkSyncEmail.Checked = CType(m_htOptions("sync_user_email"), Boolean)
        Else
            chkSyncEmail.Checked = False
        End If

        If (m_htOptions.ContainsKey("enable_occupancy_debug")) Then
            chkOccupancyDebug.Checked = CType(m_htOptions("enable_occupancy_debug"), Boolean)
        Else
            chkOccupancyDebug.Checked = False
        End If

        If (m_htOptions.ContainsKey("sync_employee_id")) Then
            chkSyncEmployeeID.Checked = CType(m_htOptions("sync_employee_id"), Boolean)
        Else
            chkSyncEmployeeID.Checked = True
        End If
        If (m_htOptions.ContainsKey("filter_active_cardholders")) Then
            chkFilterActiveBadge.Checked = CType(m_htOptions("filter_active_cardholders"), Boolean)
        Else
            chkFilterActiveBadge.Checked = False
        End If


        If (m_htOptions.ContainsKey("filter_expired_cardholders")) Then
            chkFilterExpiredBadges.Checked = CType(m_htOptions("filter_expired_cardholders"), Boolean)
        Else
            chkFilterExpiredBadges.Checked = False
        End If

        ' The day count for nudFilterExpiredDateDays is read from the key
        ' filter_active_cardholders_days and defaults to 365.
        If (m_htOptions.ContainsKey("filter_active_cardholders_days")) Then
            nudFilterExpiredDateDays.Value = CType(m_htOptions("filter_active_cardholders_days"), Decimal)
        Else
            nudFilterExpiredDateDays.Value = 365
        End If

        If (m_htOptions.ContainsKey("check_heartbeat")) Then
            chkCheckHeartbeat.Checked = CType(m_htOptions("check_heartbeat"), Boolean)
        Else
            chkCheckHeartbeat.Checked = True
        End If


        ' A present key whose value is not a Hashtable leaves htCustomFields at whatever value it
        ' already held. Only a missing key creates a fresh empty table.
        If (m_htOptions.ContainsKey("customFields")) Then
            If (TypeOf m_htOptions("customFields") Is Hashtable) Then
                htCustomFields = CType(m_htOptions("customFields"), Hashtable)
            End If
        Else
            htCustomFields = New Hashtable
        End If

        ' The enabled mappings are stored as one comma-separated string. For example, "a,b,a"
        ' becomes the set {a, b} because the HashSet drops duplicates. A missing or empty string
        ' leaves lstCustomFieldMappingEnabled untouched.
        If (m_htOptions.ContainsKey("customFieldsMappingEnabled")) Then
            Dim strCustomFieldMappingEnabled As String = CType(m_htOptions("customFieldsMappingEnabled"), String)
            If (strCustomFieldMappingEnabled <> "") Then
                lstCustomFieldMappingEnabled = New HashSet(Of String)(strCustomFieldMappingEnabled.Split(","c))
            End If
        End If

        ' This follows the same rule as htCustomFields: a non-Hashtable value keeps the field's
        ' prior contents, and only an absent key resets it to an empty table.
        If (m_htOptions.ContainsKey("customBadgeFields")) Then
            If TypeOf m_htOptions("customBadgeFields") Is Hashtable Then
                htCustomBadgeFields = CType(m_htOptions("customBadgeFields"), Hashtable)
            End If
        Else
            htCustomBadgeFields = New Hashtable
        End If

        ' The combo is bound to a one-item list holding the saved directory, so the previous
        ' choice is visible without querying directories. If either the ID or the name is empty,
        ' the combo is left unbound.
        If (strDirectoryID <> "" AndAlso strDirectoryName <> "") Then
            Dim lstItems As New List(Of ItemWithID)
            Dim item As New ItemWithID(strDirectoryName, strDirectoryID)
            lstItems.Add(item)
            cmbDirectory.DisplayMember = "Name"
            cmbDirectory.ValueMember = "ID"
            cmbDirectory.DataSource = lstItems
        End If

        Dim strSQL = $"SELECT * FROM LNL_Segment"
        ' Segments come from the LNL_Segment table through m_dbConn. A Nothing result or a missing
        ' filter list skips the fill, leaving the list box's existing items in place.
        Dim dtResults = m_dbConn.GetDataRowsBySQL(strSQL)
        If (dtResults IsNot Nothing AndAlso m_lstSegments IsNot Nothing) Then
            clbSelectedSegments.Items.Clear()
            For Each drSegment As DataRow In dtResults
                ' Each segment is ticked when its ID is in m_lstSegments. For example, a filter of
                ' {2, 5} and rows with IDs 1, 2 and 5 produce three items with 2 and 5 checked.
                clbSelectedSegments.Items.Add(New ItemWithID(CStr(drSegment("NAME")), CStr(drSegment("ID"))), m_lstSegments.Contains(CInt(drSegment("ID"))))
            Next
        End If

        strSQL = $"SELECT * FROM LNL_Badgetype"
        ' dtResults now holds the badge types. It is kept deliberately, because the vehicle
        ' badge-type list below reuses these same rows instead of running another query.
        dtResults = m_dbConn.GetDataRowsBySQL(strSQL)
        If (dtResults IsNot Nothing AndAlso m_lstBadgeTypes IsNot Nothing) Then
            clbBadgeTypes.Items.Clear()
            For Each drBadgeType As DataRow In dtResults
                Dim strName As String = NullToString(drBadgeType("NAME"))
                ' Badge types whose name comes back empty from NullToString are not listed, so
                ' they can never be ticked even if their ID is in m_lstBadgeTypes.
                If Not (String.IsNullOrEmpty(strName)) Then
                    clbBadgeTypes.Items.Add(New ItemWithID(strName, CStr(drBadgeType("ID"))),
                                        m_lstBadgeTypes.Contains(CInt(drBadgeType("ID"))))
                End If
            Next
        End If

        ' Unlike the other options, custom_mappings is read without a ContainsKey check. The
        ' Hashtable indexer returns Nothing for a missing key, so DeSerializeCustomMappings then
        ' receives Nothing.
        DeSerializeCustomMappings(lsvFieldMappingsCardHolder, CStr(m_htOptions("custom_mappings")))

        If (m_htOptions.ContainsKey("dont_send_access_grant_or_deny")) Then
            chkDontSendAccessGrantOrDeny.Checked = CType(m_htOptions("dont_send_access_grant_or_deny"), Boolean)
        Else
            chkDontSendAccessGrantOrDeny.Checked = False
        End If

        If (m_htOptions.ContainsKey("subscribe_to_soft_apb_events")) Then
            chkSoftAPBEvents.Checked = CType(m_htOptions("subscribe_to_soft_apb_events"), Boolean)
        Else
            chkSoftAPBEvents.Checked = False
        End If

        If (m_htOptions.ContainsKey("trace_software_events_openaccess")) Then
            chkTraceSoftwareEvents.Checked = CType(m_htOptions("trace_software_events_openaccess"), Boolean)
        Else
            chkTraceSoftwareEvents.Checked = False
        End If

        If (m_htOptions.ContainsKey("legacy_api")) Then
            chkLegacy.Checked = CType(m_htOptions("legacy_api"), Boolean)
        Else
            chkLegacy.Checked = False
        End If

        If (m_htOptions.ContainsKey("enable_record_deletion")) Then
            chkDeleteRecords.Checked = CType(m_htOptions("enable_record_deletion"), Boolean)
        Else
            chkDeleteRecords.Checked = True
        End If

        ' The request timeout defaults to 30.
        If (m_htOptions.ContainsKey("request_timeout")) Then
            nudTimeout.Value = CType(m_htOptions("request_timeout"), Decimal)
        Else
            nudTimeout.Value = 30
        End If

        If (m_htOptions.ContainsKey("vehicle_types_filter")) Then
            ' The vehicle type filter is parsed the same way as the badge-type filter and must be
            ' in place before the loop below decides which rows start checked.
            m_lstVehicleTypes = ParseLstOfIntegers(CStr(m_htOptions("vehicle_types_filter")))
        Else
            m_lstVehicleTypes = New List(Of Integer)
        End If

        ' The loop iterates the badge-type rows from the LNL_Badgetype query, so vehicle types are
        ' chosen from badge types. Moving this block after another query assigned to dtResults
        ' would list the wrong rows.
        If (dtResults IsNot Nothing AndAlso m_lstVehicleTypes IsNot Nothing) Then
            clbVehicleBadgeTypes.Items.Clear()
            For Each drBadgeType As DataRow In dtResults
                Dim strName As String = NullToString(drBadgeType("NAME"))
                If Not (String.IsNullOrEmpty(strName)) Then
                    clbVehicleBadgeTypes.Items.Add(New ItemWithID(strName, CStr(drBadgeType("ID"))),
                                        m_lstVehicleTypes.Contains(CInt(drBadgeType("ID"))))
                End If
            Next
        End If

        If (m_htOptions.ContainsKey("enable_vehicle_mappings")) Then
            chkEnableVehiclesFromBadgeTypes.Checked = CType(m_htOptions("enable_vehicle_mappings"), Boolean)
        Else
            chkEnableVehiclesFromBadgeTypes.Checked = False
        End If

        If (m_htOptions.ContainsKey("vehicle_lic_plate_field")) Then
            ' The three vehicle fields default to the column names SSNO, ADDRESS and MIDNAME, and
            ' the vehicle company falls back to DEFAULT_COMPANIES_REFERENCE.
            txtVehicleLicPlate.Text = CType(m_htOptions("vehicle_lic_plate_field"), String)
        Else
            txtVehicleLicPlate.Text = "SSNO"
        End If

        If (m_htOptions.ContainsKey("vehicle_type_field")) Then
            txtVehicleType.Text = CType(m_htOptions("vehicle_type_field"), String)
        Else
            txtVehicleType.Text = "ADDRESS"
        End If

        If (m_htOptions.ContainsKey("vehicle_id_field")) Then
            txtVehicleID.Text = CType(m_htOptions("vehicle_id_field"), String)
        Else
            txtVehicleID.Text = "MIDNAME"
        End If

        If (m_htOptions.ContainsKey("vehicle_company_name")) Then
            txtVehicleCompanyName.Text = CType(m_htOptions("vehicle_company_name"), String)
        Else
            txtVehicleCompanyName.Text = DEFAULT_COMPANIES_REFERENCE
        End If

        If (m_htOptions.ContainsKey("subscription_description")) Then
            txtSubName.Text = CType(m_htOptions("subscription_description"), String)
        Else
            ' The subscription description falls back to a fixed string when none was saved.
            txtSubName.Text = "XPressEntry Watcher"
        End If

        If (m_htOptions.ContainsKey("enable_user_gender_mappings")) Then
            chkEnableUserGenderSync.Checked = CType(m_htOptions("enable_user_gender_mappings"), Boolean)
        Else
            chkEnableUserGenderSync.Checked = False
        End If

        If (m_htOptions.ContainsKey("gender_field")) Then
            txtUserGenderField.Text = CType(m_htOptions("gender_field"), String)
        Else
            txtUserGenderField.Text = ""
        End If

        If (m_htOptions.ContainsKey("value_male")) Then
            txtUserGenderFieldMale.Text = CType(m_htOptions("value_male"), String)
        Else
            txtUserGenderFieldMale.Text = ""
        End If

        If (m_htOptions.ContainsKey("value_female")) Then
            txtUserGenderFieldFemale.Text = CType(m_htOptions("value_female"), String)
        Else
            txtUserGenderFieldFemale.Text = ""
        End If

        ' The test connection and the destination column combo are loaded only after all option
        ' values are in their controls. The combo is filled with the columns of the users table.
        CreateOrLoadTestConnect()
        FillComboWithLocalColumns(cboDestinationFields, "users")

        Dim lstUdfs As New List(Of UDFData)
        ' Only user-defined fields whose deleted_at is NULL are loaded. Each row is wrapped in
        ' UDFData, and a Nothing table simply yields an empty list.
        Dim udfQuery = $"SELECT * FROM udfs WHERE deleted_at IS NULL"
        Dim dtUdfs = m_dbConn.GetDataTableBySQL(udfQuery)
        If Not dtUdfs Is Nothing Then
            For Each row As DataRow In dtUdfs.Rows
                lstUdfs.Add(New UDFData(row))
            Next
        End If

        ' The user custom field control receives the saved field table and the UDF list. The
        ' mapping checkboxes are applied afterwards, and only when the set has entries.
        ctlCustomFields.LoadDictionaryOfCustomFieldsGeneric(htCustomFields, "users", Nothing, Nothing, lstUdfs)

        If lstCustomFieldMappingEnabled.Count > 0 Then
            ctlCustomFields.LoadCustomFieldMappingCheckbox(lstCustomFieldMappingEnabled)
        End If

        ' The badge custom field control is loaded from htCustomBadgeFields for the badges table,
        ' with no UDF list passed.
        ctlOnguardCustomBadgeFields.LoadDictionaryOfCustomFieldsGeneric(htCustomBadgeFields, "badges", Nothing, Nothing, Nothing)
    End Sub

End Class
