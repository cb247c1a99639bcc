' Builds the comma-separated reader profile payload for one reader. It first confirms the reader
' exists, then reads every READER_PROFILES row changed after the given timestamp and writes one
' header line plus one line per profile. Each line mixes raw column values, null-defaulted
' conversions, Base64 or text-encoded fields, values from the global g_Settings, MIFARE keys
' encrypted with the requesting reader's record, and a muster-zone field built from two extra
' muster site lookups. Every query runs on the caller's connection and transaction. The result is
' Nothing when the reader is missing or the profile query fails, and iNumRecords counts the data
' lines written.
Option Explicit On

Imports System.Data.Common
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.Text
Imports System.Text.RegularExpressions
Imports Certes
Imports Ralvaria.Alerts
Imports Ralvaria.DatabaseSync
Imports Ralvaria.DatabaseSync.modScheduler
Imports Ralvaria.Encryption
Imports Ralvaria.Models
Imports Ralvaria.Models.Exceptions
Imports Ralvaria.RFID
Imports XPressEntryServicesHost.ReaderWebSocketServer
Imports Ralvaria.Utilities
Imports Ralvaria.Email
Imports Ralvaria.Email.modEmail
Imports Twilio.Rest.Conversations.V1
Imports Twilio.TwiML.Voice
Imports XPressEntryServicesHost.clsLog


Partial Public Module modXpressEntry
    ''' <summary>
    ''' Returns the payload, or Nothing with sErr set to a fixed message when the reader lookup does
    ''' not give exactly one row. iNumRecords is assigned only once the profile query succeeds, so
    ''' on either failure it keeps whatever value the caller passed in. The caller must supply the
    ''' connection, and the transaction when the reads should share one, because every query below
    ''' uses them.
    ''' </summary>
    Public Function BuildReaderProfilesCSV(sUpdatedAt As String, ByRef iNumRecords As Integer, iReaderID As Integer, conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As StringBuilder
        Dim oReader As ReaderData = Nothing
        Dim sSQL As String = "SELECT * FROM READERS WHERE id=@id"
        Dim params As New List(Of DbParameter)({NewDbParameter("id", DbType.Int32, iReaderID, -1)})
        Dim sReaderErr As String = ""
        ' Errors from the reader lookup go to sReaderErr and are not copied into sErr. The caller
        ' only sees the message set below.
        Dim rows As DataRowCollection = GetDataRowsBySQL(sSQL, params, conn, trans, sReaderErr)

        ' Zero rows and more than one row are both treated as an unknown reader.
        If rows Is Nothing OrElse rows.Count <> 1 Then
            sErr = "Can not find reader id: " & iReaderID
            Return Nothing
        End If

        ' oReader is used only for the per-reader parts of each line: the freedom key and the
        ' record handed to EncryptMifareKey.
        oReader = New ReaderData(rows(0))

        Dim sb As New StringBuilder()

        ' A Nothing timestamp is bound as an empty string rather than as a null parameter. The
        ' newest profiles come first in the result.
        Dim profileParams As New List(Of DbParameter)({NewDbParameter("updated_at", DbType.String, If(sUpdatedAt, ""), -1)})
        ' This query writes its error into the caller's sErr. If it returns Nothing, the whole
        ' result is Nothing. An empty collection yields the header line alone, with iNumRecords
        ' set to 0.
        Dim readerProfiles As DataRowCollection = GetDataRowsBySQL("SELECT * FROM READER_PROFILES WHERE updated_at > @updated_at ORDER BY updated_at DESC", profileParams, conn, trans, sErr)


        If readerProfiles IsNot Nothing Then
            ' Values are appended raw, with no quoting or escaping. Any column whose text can hold
            ' a comma or line break must go through Base64ForReaderProfile, as the SQL,
            ' verification message and JSON columns do, or TextForReaderProfile, as the names and
            ' the other messages do. This header and the appends below must list the same columns in
            ' the same order. Adding, removing or moving one field in only one place shifts every
            ' later column for the reader.
            Dim sCols As String = "id,name,allow_user_set_manway,set_manway_from_tags,inactivity_time,data_update_freq,data_update_freq_dbl,startup_mode,check_wireless,check_power_status," &
                                  "disable_when_not_connected,display_images,report_non_employee_badges,report_non_employee_badge_action,default_facility_code,use_logo_file,logo_height,enable_quitting,enable_musters,disable_server_comms," &
                                  "disable_login,result_display_time,freedom_access,activity_view,occupancy_view,freedom_port,default_wiegand_format,enable_enrollment,enrollment_only,use_timekeeping,hide_taskbar,allow_user_toggle_taskbar,require_credentials,logo_file,wiegand_file_b64,use_fp_for_verify," &
                                  "use_fp_for_enroll,use_barcode,setup_password,use_iclass_reader,use_pcsc_fascn_reader,use_pcsc_mifare_reader,pcsc_reader_format,daily_handheld_update,enable_verification,enable_events,enable_entry_exit,enable_auto_entry_exit,enable_muster_only,display_verification_success,display_verification_user_not_found,display_verification_user_not_allowed,enable_biometric,bio_match_to_index,bio_engine_index," &
                                  "bio_sensor_index,bio_match_type_index,bio_template_type_index,bio_credential_index,bio_read_key,bio_write_key,bio_starting_page,bio_application_id,bio_number_of_pages,bio_number_of_bytes,bio_match_quality,bio_require_pin,bio_scramble_pin,use_gao_reader,fascn_format,anti_passback_enabled,anti_passback_ignore_exit,use_big_keyboard,manual_search_default,use_smartcard," &
                                  "smartcard_type,verification_methods,allow_finishing_muster,muster_enable_missing_search,enable_reader_stream,encrypt_database,encrypt_database_with_password,custom_display_sql1_enabled,custom_display_sql2_enabled,custom_display_sql1,custom_display_sql2,custom_colors,invalid_colors,muster_antipassback,images_storage_location,search_employee_no_instead_of_badge_no," &
                                  "lookup_user_by_badge_and_facility,activity_photos,fingerprint_lookup,iris_lookup,visitor_name_entry,destination_entry,multiple_occupancy,visitor_badge_types,freedom_key,mifare_key_a,mifare_key_b," &
                                  "mifare_settings,show_search_users,update_lists_on_double_click,power_off_interval,notify_last_sync_mins,disable_scan_mins,wipe_handheld_mins,send_xpe_to_xpress_freedom,allow_expiration_dates_in_format," &
                                  "need_pass_set_door,need_pass_occupancy,need_pass_activity,need_pass_entry_exit,need_pass_muster,need_pass_verification,need_pass_enroll,need_pass_set_zone,need_pass_freedom,need_pass_search_users," &
                                  "pass_set_door,pass_occupancy,pass_activity,pass_entry_exit,pass_muster,pass_verification,pass_enroll,pass_set_zone,pass_freedom,pass_search_users,rfid_download_interval,rfid_trend_interval_timeout," &
                                  "rfid_trend_percentage_threshold,rfid_evaluation_interval,rfid_trend_threshold_min_scans,rfid_smoothing_coefficient,rfid_number_of_null_values_to_average_scans,rfid_number_of_trailing_null_values_to_cut," &
                                  "rfid_require_activity_from_both_entry_and_exit,rfid_debug_rfid,image_row_height,grid_row_height,max_users_on_grid,auto_exit_after_not_seen,minimum_seconds_between_activities,trend_evaluation_method," &
                                  "difference_required_to_process,override_intervals,rfid_same_side_entry_check_under,rfid_outside_scans_to_average_for_same_side,event_duration_hours,event_error_message,require_scan_for_badges,culture_code," &
                                  "status_access_granted_entry,status_access_granted_exit,status_access_denied,status_user_not_found,mustering_site_zones,mustering_site_zone_name,muster_site_id,enable_idscan_dotnet,assign_temp_visitor_badges," &
                                  "extended_visitor_fields,check_watch_lists_for_address,check_watch_lists_for_name,barcode_only_numeric," &
                                  "muster_remain_in_zone,ssl_protocol,allow_users_to_trust_certificates,fp_max_retries,parse_identiv_card_number,identiv_formats,barcode_lookup_field,display_employee_no_instead," &
                                  "require_biometric_on_exit,allow_search_of_invalid_badge,auto_search_users,validate_biometric_from_card,fingerprint_timeout,lock_device_after_minutes_not_connected_to_server,disable_launcher,use_text_size," &
                                  "text_size,first_name_first,last_name_first,swipe_to_muster,enable_grabba,use_ocr_scan,ocr_read_single_line,ocr_character_type_regex,barcode_regex,barcode_prefix,barcode_postfix,ocr_prefix,ocr_postfix,form_fields_displayed," &
                                  "form_field_title,reader_validation_sounds,reauthentication_time,activity_on_guard_log_in_out,disable_exit_mode,enable_form_field_on_entry,enable_form_field_on_exit,enable_multi_user_entry_exit,show_and_sort_by_last_reader_scan," &
                                  "custom_badge_layouts,muster_custom_list_sql,muster_custom_display_sql,timestamp_display_format,websocket_port,websocket_ssl,muster_custom_list_alignment,muster_custom_list_size,sync_device_time_to_server,custom_access_granted_sound,custom_access_denied_sound," &
                                  "custom_user_not_found_sound,custom_exit_granted_sound,enable_validation_tts,soft_anti_passback_interval,soft_anti_passback_enabled,status_anti_passback,status_soft_anti_passback,enable_multi_user_temperature_scan," &
                                  "enable_external_devices_setup,disable_form_field_prompt_hours,check_date_message,check_date_field,prompt_form_field_once_daily,json_settings,deleted_at"
            sb.Append(sCols & vbCrLf)

            ' The count is reset here and incremented once per returned row. It therefore matches
            ' the number of data lines appended below, including rows that carry a deleted_at
            ' value.
            iNumRecords = 0
            For Each r As DataRow In readerProfiles
                Dim iDataUpdateFreq As Integer
                iNumRecords += 1

                sb.Append(r("id") & ",")
                sb.Append(TextForReaderProfile(NullToString(r("name"), "")) & ",")
                sb.Append(r("allow_user_set_manway") & ",")
                sb.Append(r("set_manway_from_tags") & ",")
                sb.Append(r("inactivity_time") & ",")
                ' data_update_freq is written twice. The first copy is an integer, with -1 when
                ' the column is null. The second is the formatted double that fills the
                ' data_update_freq_dbl column.
                iDataUpdateFreq = CInt(NullToInteger(r("data_update_freq"), -1))
                sb.Append(iDataUpdateFreq & ",")
                sb.Append(FormatDoubleForReaderProfile(r("data_update_freq")) & ",")
                sb.Append(r("startup_mode") & ",")
                sb.Append(r("check_wireless") & ",")
                sb.Append(r("check_power_status") & ",")
                sb.Append(r("disable_when_not_connected") & ",")
                sb.Append(r("display_images") & ",")
                sb.Append(r("report_non_employee_badges") & ",")
                sb.Append(r("report_non_employee_badge_action") & ",")
                sb.Append(r("default_facility_code") & ",")
                sb.Append(r("use_logo_file") & ",")
                sb.Append(r("logo_height") & ",")
                sb.Append(r("enable_quitting") & ",")
                sb.Append(r("enable_musters") & ",")
                sb.Append(r("disable_server_comms") & ",")
                sb.Append(r("disable_login") & ",")
                sb.Append(r("result_display_time") & ",")
                sb.Append(r("freedom_access") & ",")
                sb.Append(r("activity_view") & ",")
                sb.Append(r("occupancy_view") & ",")
                ' The freedom_port column always carries the literal 8080. The row's own
                ' freedom_port value is never read.
                sb.Append("8080" & ",")
                sb.Append(r("default_wiegand_format") & ",")
                sb.Append(r("enable_enrollment") & ",")
                sb.Append(r("enrollment_only") & ",")
                sb.Append(r("use_timekeeping") & ",")
                sb.Append(r("hide_taskbar") & ",")
                sb.Append(r("allow_user_toggle_taskbar") & ",")
                ' require_credentials comes from the global settings, so every profile line in one
                ' payload carries the same value.
                sb.Append(g_Settings.RequireReaderCredentials & ",")
                ' use_logo_file must hold a value here, because CBool cannot convert DBNull. When
                ' the flag is false, the logo_file column is left empty. When it is true but
                ' logo_file is null, Base64ForReaderProfile receives Nothing.
                If CBool(r("use_logo_file")) Then
                    Dim logoFile As Byte() = Nothing
                    If r("logo_file") IsNot DBNull.Value Then
                        logoFile = CType(r("logo_file"), Byte())
                    End If
                    sb.Append(Base64ForReaderProfile(logoFile) & ",")
                Else
                    sb.Append("" & ",")
                End If
                ' wiegand_file_b64 is filled from the global Wiegand format data, not from the
                ' profile row, so it is identical on every line.
                sb.Append(Base64ForReaderProfile(NullToString(g_Settings.WiegandFormatData, "")) & ",")
                sb.Append(r("use_fp_for_verify") & ",")
                sb.Append(r("use_fp_for_enroll") & ",")
                sb.Append(r("use_barcode") & ",")
                sb.Append(r("setup_password") & ",")
                sb.Append(r("use_iclass_reader") & ",")
                sb.Append(r("use_pcsc_fascn_reader") & ",")
                sb.Append(r("use_pcsc_mifare_reader") & ",")
                sb.Append(r("pcsc_reader_format") & ",")
                sb.Append(r("daily_handheld_update") & ",")
                sb.Append(r("enable_verification") & ",")
                sb.Append(r("enable_events") & ",")
                sb.Append(r("enable_entry_exit") & ",")
                sb.Append(r("enable_auto_entry_exit") & ",")
                sb.Append(r("enable_muster_only") & ",")
                sb.Append(Base64ForReaderProfile(NullToString(r("display_verification_success"), "")) & ",")
                sb.Append(Base64ForReaderProfile(NullToString(r("display_verification_user_not_found"), "")) & ",")
                sb.Append(Base64ForReaderProfile(NullToString(r("display_verification_user_not_allowed"), "")) & ",")
                sb.Append(r("enable_biometric") & ",")
                ' The biometric indexes, page and quality settings fall back to -1 when null, so
                ' the reader gets a number instead of an empty field.
                sb.Append(NullToInt(r("bio_match_to_index"), -1) & ",")
                sb.Append(NullToInt(r("bio_engine_index"), -1) & ",")
                sb.Append(NullToInt(r("bio_sensor_index"), -1) & ",")
                sb.Append(NullToInt(r("bio_match_type_index"), -1) & ",")
                sb.Append(NullToInt(r("bio_template_type_index"), -1) & ",")
                sb.Append(NullToInt(r("bio_credential_index"), -1) & ",")
                ' The read and write keys go through ToString, which turns a DBNull into an empty
                ' field.
                sb.Append(r("bio_read_key").ToString() & ",")
                sb.Append(r("bio_write_key").ToString() & ",")
                sb.Append(NullToInt(r("bio_starting_page"), -1) & ",")
                sb.Append(NullToInt(r("bio_application_id"), -1) & ",")
                sb.Append(NullToInt(r("bio_number_of_pages"), -1) & ",")
                sb.Append(NullToInt(r("bio_number_of_bytes"), -1) & ",")
                sb.Append(NullToInt(r("bio_match_quality"), -1) & ",")
                sb.Append(r("bio_require_pin") & ",")
                sb.Append(r("bio_scramble_pin") & ",")
                sb.Append(r("use_gao_reader") & ",")
                sb.Append(Base64ForReaderProfile(NullToString(r("fascn_format"), "")) & ",")
                sb.Append(r("anti_passback_enabled") & ",")
                sb.Append(r("anti_passback_ignore_exit") & ",")
                sb.Append(r("use_big_keyboard") & ",")
                sb.Append(r("manual_search_default") & ",")
                sb.Append(r("use_smartcard") & ",")
                sb.Append(r("smartcard_type") & ",")
                sb.Append(r("verification_methods") & ",")
                sb.Append(r("allow_finishing_muster") & ",")
                ' Columns read through NullToBoolean, NullToInteger or NullToString get a default
                ' when null. Columns appended directly as r(...) pass their stored value through
                ' without a default.
                sb.Append(NullToBoolean(r("muster_enable_missing_search")) & ",")
                sb.Append(r("enable_reader_stream") & ",")
                sb.Append(r("encrypt_database") & ",")
                sb.Append(r("encrypt_database_with_password") & ",")
                sb.Append(r("custom_display_sql1_enabled") & ",")
                sb.Append(r("custom_display_sql2_enabled") & ",")
                sb.Append(Base64ForReaderProfile(NullToString(r("custom_display_sql1"), "")) & ",")
                sb.Append(Base64ForReaderProfile(NullToString(r("custom_display_sql2"), "")) & ",")
                sb.Append(NullToString(r("custom_colors"), "") & ",")
                sb.Append(NullToString(r("invalid_colors"), "") & ",")
                sb.Append(r("muster_antipassback") & ",")
                sb.Append(NullToString(r("images_storage_location"), "") & ",")
                sb.Append(NullToBoolean(r("search_employee_no_instead_of_badge_no")) & ",")
                sb.Append(NullToBoolean(r("lookup_user_by_badge_and_facility")) & ",")
                sb.Append(r("activity_photos") & ",")
                sb.Append(r("fingerprint_lookup") & ",")
                sb.Append(r("iris_lookup") & ",")
                sb.Append(r("visitor_name_entry") & ",")
                sb.Append(r("destination_entry") & ",")
                sb.Append(r("multiple_occupancy") & ",")
                sb.Append(r("visitor_badge_types") & ",")

                ' The freedom key comes from the requesting reader, not from the profile row, so
                ' every line in one payload carries the same key. A fixed literal is sent when the
                ' reader has none.
                Dim sFreedomKey As String = oReader.freedom_key
                If String.IsNullOrEmpty(sFreedomKey) Then
                    sFreedomKey = "KEYPLACEHOLDER16"
                End If
                sb.Append(sFreedomKey & ",")

                ' Both MIFARE keys go through EncryptMifareKey together with the requesting
                ' reader's record. A null column is handed over as an empty string.
                sb.Append(EncryptMifareKey(oReader, NullToString(r("mifare_key_a"), "")) & ",")
                sb.Append(EncryptMifareKey(oReader, NullToString(r("mifare_key_b"), "")) & ",")

                sb.Append(NullToString(r("mifare_settings"), "") & ",")
                sb.Append(r("show_search_users") & ",")
                sb.Append(r("update_lists_on_double_click") & ",")
                ' These minute and interval counts default to 0 when null. The RFID, grid and
                ' row-height numbers further down default to -1 instead.
                sb.Append(NullToInteger(r("power_off_interval"), 0) & ",")
                sb.Append(NullToInteger(r("notify_last_sync_mins"), 0) & ",")
                sb.Append(NullToInteger(r("disable_scan_mins"), 0) & ",")
                sb.Append(NullToInteger(r("wipe_handheld_mins"), 0) & ",")
                sb.Append(NullToBoolean(r("send_xpe_to_xpress_freedom")) & ",")
                sb.Append(NullToString(r("allow_expiration_dates_in_format"), "") & ",")
                sb.Append(NullToBoolean(r("need_pass_set_door")) & ",")
                sb.Append(NullToBoolean(r("need_pass_occupancy")) & ",")
                sb.Append(NullToBoolean(r("need_pass_activity")) & ",")
                sb.Append(NullToBoolean(r("need_pass_entry_exit")) & ",")
                sb.Append(NullToBoolean(r("need_pass_muster")) & ",")
                sb.Append(NullToBoolean(r("need_pass_verification")) & ",")
                sb.Append(NullToBoolean(r("need_pass_enroll")) & ",")
                sb.Append(NullToBoolean(r("need_pass_set_zone")) & ",")
                sb.Append(NullToBoolean(r("need_pass_freedom")) & ",")
                sb.Append(NullToBoolean(r("need_pass_search_users")) & ",")
                ' The per-screen passwords are written as stored, with an empty field for null.
                ' They pair one-to-one, in the same order, with the need_pass flags above.
                sb.Append(NullToString(r("pass_set_door"), "") & ",")
                sb.Append(NullToString(r("pass_occupancy"), "") & ",")
                sb.Append(NullToString(r("pass_activity"), "") & ",")
                sb.Append(NullToString(r("pass_entry_exit"), "") & ",")
                sb.Append(NullToString(r("pass_muster"), "") & ",")
                sb.Append(NullToString(r("pass_verification"), "") & ",")
                sb.Append(NullToString(r("pass_enroll"), "") & ",")
                sb.Append(NullToString(r("pass_set_zone"), "") & ",")
                sb.Append(NullToString(r("pass_freedom"), "") & ",")
                sb.Append(NullToString(r("pass_search_users"), "") & ",")
                sb.Append(NullToInteger(r("rfid_download_interval"), -1) & ",")
                sb.Append(NullToInteger(r("rfid_trend_interval_timeout"), -1) & ",")
                sb.Append(NullToInteger(r("rfid_trend_percentage_threshold"), -1) & ",")
                sb.Append(NullToInteger(r("rfid_evaluation_interval"), -1) & ",")
                sb.Append(NullToInteger(r("rfid_trend_threshold_min_scans"), -1) & ",")
                ' Fractional RFID settings go through FormatDoubleForReaderProfile rather than
                ' plain concatenation, the same as data_update_freq_dbl.
                sb.Append(FormatDoubleForReaderProfile(r("rfid_smoothing_coefficient")) & ",")
                sb.Append(NullToInteger(r("rfid_number_of_null_values_to_average_scans"), -1) & ",")
                sb.Append(NullToInteger(r("rfid_number_of_trailing_null_values_to_cut"), -1) & ",")
                sb.Append(NullToBoolean(r("rfid_require_activity_from_both_entry_and_exit")) & ",")
                sb.Append(NullToBoolean(r("rfid_debug_rfid")) & ",")
                sb.Append(NullToInteger(r("image_row_height"), -1) & ",")
                sb.Append(NullToInteger(r("grid_row_height"), -1) & ",")
                sb.Append(NullToInteger(r("max_users_on_grid"), -1) & ",")
                sb.Append(NullToInteger(r("auto_exit_after_not_seen"), -1) & ",")
                sb.Append(NullToInteger(r("minimum_seconds_between_activities"), -1) & ",")
                sb.Append(NullToInteger(r("trend_evaluation_method"), -1) & ",")
                sb.Append(FormatDoubleForReaderProfile(r("difference_required_to_process")) & ",")
                sb.Append(NullToString(r("override_intervals"), "") & ",")
                sb.Append(FormatDoubleForReaderProfile(r("rfid_same_side_entry_check_under")) & ",")
                sb.Append(FormatDoubleForReaderProfile(r("rfid_outside_scans_to_average_for_same_side")) & ",")
                sb.Append(NullToInteger(r("event_duration_hours"), -1) & ",")
                ' Free-text messages go through TextForReaderProfile. culture_code, which sits
                ' between them, is written raw.
                sb.Append(TextForReaderProfile(NullToString(r("event_error_message"), "")) & ",")
                sb.Append(NullToBoolean(r("require_scan_for_badges")) & ",")
                sb.Append(NullToString(r("culture_code"), "") & ",")
                sb.Append(TextForReaderProfile(NullToString(r("status_access_granted_entry"), "")) & ",")
                sb.Append(TextForReaderProfile(NullToString(r("status_access_granted_exit"), "")) & ",")
                sb.Append(TextForReaderProfile(NullToString(r("status_access_denied"), "")) & ",")
                sb.Append(TextForReaderProfile(NullToString(r("status_user_not_found"), "")) & ",")

                ' The muster site ID comes from the mustering_group_id column, which has no header
                ' entry of its own, and is -1 when null. That -1 is still used in both lookups
                ' below, so they search for site -1.
                Dim iMusterSiteID As Integer = NullToInteger(r("mustering_group_id"), -1)
                Dim sMusterSiteName As String = ""
                ' Stays -1 unless the site has at least one monitored zone with an ID above zero.
                Dim sMusterZoneList As String = "-1"

                ' Reads zone_id from muster_sites_muster_to_zones for this site, ignoring deleted
                ' links, with "-1" as the fallback. It passes both the global connection string
                ' and the caller's connection and transaction.
                Dim sMusterZoneEndID As String = GetFieldFromDB("muster_sites_muster_to_zones", " deleted_at IS NULL AND muster_site_id=" & iMusterSiteID, Ralvaria.DatabaseSync.modDatabase.g_sConn, "zone_id", "-1", conn, trans)

                ' Get the zones associated with the muster group
                Dim sMusterSiteQuery As String = "SELECT mg.name, msmz.zone_id 
                              FROM muster_sites mg 
                              LEFT JOIN muster_sites_monitored_zones msmz ON msmz.muster_site_id = mg.id AND msmz.deleted_at IS NULL 
                              WHERE mg.id = " & iMusterSiteID & " AND mg.deleted_at IS NULL"

                ' Use StringBuilder to construct the muster_zone_list
                Dim zoneIdListBuilder As New StringBuilder()

                ' Fetch the data
                Dim dtMusterSite As DataTable = GetDataTableBySQL(sMusterSiteQuery, conn, trans, sErr)

                ' Process the data
                If dtMusterSite IsNot Nothing AndAlso dtMusterSite.Rows.Count > 0 Then
                    ' Each row is one monitored zone of the same site. For example, zones 4 and 9
                    ' build "4;9;" here, which becomes "(4;9)" after the trim below.
                    For Each drZone As DataRow In dtMusterSite.Rows
                        ' Assuming the group_name and zone_id are consistent across all rows
                        If String.IsNullOrEmpty(sMusterSiteName) Then
                            ' Every row repeats the same site name, so the first non-empty one is
                            ' kept and the rest are ignored.
                            sMusterSiteName = NullToString(drZone("name"), "")
                        End If

                        ' Get zone_id
                        Dim zoneId As Integer = NullToInteger(drZone("zone_id"), -1)
                        ' zoneId only decides whether the zone is kept; its text form is what gets
                        ' appended. A null zone_id from the LEFT JOIN becomes -1 and is skipped.
                        Dim sZone As String = NullToString(drZone("zone_id"), "")
                        If zoneId > 0 Then
                            ' Add zone_id to the list
                            zoneIdListBuilder.Append(sZone).Append(";")
                        End If
                    Next

                    ' Remove the last semicolon if the list is not empty
                    If zoneIdListBuilder.Length > 0 Then
                        ' Drops the trailing semicolon before the list is wrapped in parentheses.
                        zoneIdListBuilder.Remove(zoneIdListBuilder.Length - 1, 1)
                        sMusterZoneList = "(" & zoneIdListBuilder.ToString() & ")"
                    End If
                End If

                ' Both muster values share the single mustering_site_zones column. They are joined
                ' as key=value pairs with "&", so no extra comma enters the line. With end zone 7
                ' and zones 4 and 9, the field is zone_end_id=7&zone_list=(4;9). With no zones, it
                ' ends in zone_list=-1.
                sb.Append("zone_end_id=" & sMusterZoneEndID & "&" & "zone_list=" & sMusterZoneList & ",")
                ' The site name is written as text, not Base64-encoded.
                sb.Append(TextForReaderProfile(sMusterSiteName) & ",")
                ' muster_site_id repeats the ID used for the lookups, and is -1 when the profile
                ' has no group.
                sb.Append(iMusterSiteID & ",")
                sb.Append(NullToBoolean(r("enable_idscan_dotnet")) & ",")
                sb.Append(NullToBoolean(r("assign_temp_visitor_badges")) & ",")
                sb.Append(NullToBoolean(r("extended_visitor_fields")) & ",")
                sb.Append(NullToBoolean(r("check_watch_lists_for_address")) & ",")
                sb.Append(NullToBoolean(r("check_watch_lists_for_name")) & ",")
                sb.Append(NullToBoolean(r("barcode_only_numeric")) & ",")
                sb.Append(NullToBoolean(r("muster_remain_in_zone")) & ",")
                sb.Append(NullToInteger(r("ssl_protocol"), -1) & ",")
                sb.Append(NullToBoolean(r("allow_users_to_trust_certificates")) & ",")
                sb.Append(NullToInteger(r("fp_max_retries"), 0) & ",")
                sb.Append(NullToBoolean(r("parse_identiv_card_number")) & ",")
                sb.Append(NullToString(r("identiv_formats"), "") & ",")
                sb.Append(NullToString(r("barcode_lookup_field"), "") & ",")
                sb.Append(NullToBoolean(r("display_employee_no_instead")) & ",")
                sb.Append(NullToBoolean(r("require_biometric_on_exit")) & ",")
                sb.Append(NullToBoolean(r("allow_search_of_invalid_badge")) & ",")
                sb.Append(NullToBoolean(r("auto_search_users")) & ",")
                sb.Append(NullToBoolean(r("validate_biometric_from_card")) & ",")
                sb.Append(NullToInteger(r("fingerprint_timeout"), 0) & ",")
                sb.Append(NullToInteger(r("lock_device_after_minutes_not_connected_to_server"), 0) & ",")
                sb.Append(NullToBoolean(r("disable_launcher")) & ",")
                sb.Append(NullToBoolean(r("use_text_size")) & ",")
                sb.Append(NullToInteger(r("text_size"), -1) & ",")
                sb.Append(NullToBoolean(r("first_name_first")) & ",")
                sb.Append(NullToBoolean(r("last_name_first")) & ",")
                sb.Append(NullToBoolean(r("swipe_to_muster")) & ",")
                sb.Append(NullToBoolean(r("enable_grabba")) & ",")
                sb.Append(NullToBoolean(r("use_ocr_scan")) & ",")
                sb.Append(r("ocr_read_single_line") & ",")
                sb.Append(NullToString(r("ocr_character_type_regex"), "") & ",")
                sb.Append(NullToString(r("barcode_regex"), "") & ",")
                sb.Append(NullToString(r("barcode_prefix"), "") & ",")
                sb.Append(NullToString(r("barcode_postfix"), "") & ",")
                sb.Append(NullToString(r("ocr_prefix"), "") & ",")
                sb.Append(NullToString(r("ocr_postfix"), "") & ",")
                sb.Append(NullToString(r("form_fields_displayed"), "") & ",")
                sb.Append(TextForReaderProfile(NullToString(r("form_field_title"), "")) & ",")
                sb.Append(NullToString(r("reader_validation_sounds"), "") & ",")
                sb.Append(NullToInteger(r("reauthentication_time"), 0) & ",")
                sb.Append(NullToBoolean(r("activity_on_guard_log_in_out")) & ",")
                sb.Append(NullToBoolean(r("disable_exit_mode")) & ",")
                sb.Append(NullToBoolean(r("enable_form_field_on_entry")) & ",")
                sb.Append(NullToBoolean(r("enable_form_field_on_exit")) & ",")
                sb.Append(NullToBoolean(r("enable_multi_user_entry_exit")) & ",")
                sb.Append(NullToBoolean(r("show_and_sort_by_last_reader_scan")) & ",")
                sb.Append(NullToString(r("custom_badge_layouts"), "") & ",")
                sb.Append(Base64ForReaderProfile(NullToString(r("muster_custom_list_sql"), "")) & ",")
                sb.Append(Base64ForReaderProfile(NullToString(r("muster_custom_display_sql"), "")) & ",")
                ' timestamp_display_format, the WebSocket port and the SSL flag all come from
                ' global settings and are the same on every line. The format is Base64 encoded
                ' like the SQL columns.
                sb.Append(Base64ForReaderProfile(NullToString(g_Settings.TimestampDisplayFormat, "")) & ",")
                ' IIf evaluates both ports before choosing between them. With WebSocketSSL set,
                ' the SSL port is sent; otherwise the plain server port is sent.
                sb.Append(IIf(g_Settings.WebSocketSSL, g_Settings.ServerSSLPort, g_Settings.ServerPort) & ",")
                sb.Append(NullToBoolean(g_Settings.WebSocketSSL) & ",")
                sb.Append(NullToString(r("muster_custom_list_alignment"), "") & ",")
                sb.Append(NullToString(r("muster_custom_list_size"), "") & ",")
                sb.Append(NullToBoolean(r("sync_device_time_to_server")) & ",")
                sb.Append(NullToString(r("custom_access_granted_sound"), "") & ",")
                sb.Append(NullToString(r("custom_access_denied_sound"), "") & ",")
                sb.Append(NullToString(r("custom_user_not_found_sound"), "") & ",")
                sb.Append(NullToString(r("custom_exit_granted_sound"), "") & ",")
                sb.Append(NullToBoolean(r("enable_validation_tts")) & ",")
                sb.Append(NullToInteger(r("soft_anti_passback_interval"), 0) & ",")
                sb.Append(NullToBoolean(r("soft_anti_passback_enabled")) & ",")
                sb.Append(TextForReaderProfile(NullToString(r("status_anti_passback"), "")) & ",")
                sb.Append(TextForReaderProfile(NullToString(r("status_soft_anti_passback"), "")) & ",")
                sb.Append(NullToBoolean(r("enable_multi_user_temperature_scan")) & ",")
                sb.Append(NullToBoolean(r("enable_external_devices_setup")) & ",")
                sb.Append(NullToInteger(r("disable_form_field_prompt_hours"), -1) & ",")
                sb.Append(TextForReaderProfile(NullToString(r("check_date_message"), "")) & ",")
                sb.Append(NullToString(r("check_date_field"), "") & ",")
                sb.Append(NullToBoolean(r("prompt_form_field_once_daily")) & ",")
                ' The json_settings column should be added to reader_profiles as of release 3.5.  If it is missing, then this is an update from
                ' version pre 3.5, so we generate the json on-the-fly.  This will get persisted to the database when the next data sync happens, or 
                ' possibly earlier, if user modifies the profile in the database.
                Dim sJsonSettings As String = NullToString(r("json_settings"), "")
                ' When json_settings is empty, it is rebuilt from the whole row through
                ' ReaderProfileData, so every line still carries a JSON column.
                If String.IsNullOrEmpty(sJsonSettings) Then
                    ' This case should only occur in the context where the database is being updated from a pre 3.5 build.  Once the XPE service 
                    ' deserializes the profile on startup, the json_settings value will be set.
                    Dim rpData As New ReaderProfileData(r)
                    sJsonSettings = rpData.SerializedJsonSettings()
                End If
                ' Base64 encoding keeps any commas and line breaks inside the JSON from splitting
                ' the line.
                sb.Append(Base64ForReaderProfile(sJsonSettings) & ",")

                ' deleted_at closes the line with CRLF instead of a comma, matching the last
                ' header column. Rows are not filtered on deleted_at, so deleted profiles are sent
                ' too, with their deletion time in this column.
                sb.Append(r("deleted_at") & vbCrLf)

            Next
        Else
            ' A failed profile query returns Nothing, discarding the StringBuilder even though the
            ' reader was found.
            sb = Nothing
        End If

        Return sb
    End Function


End Module
