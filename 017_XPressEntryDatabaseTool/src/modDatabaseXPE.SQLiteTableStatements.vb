' Fills two shared, name-keyed collections describing a local SQLite schema. One maps each table
' name to a schema version number, and the other maps the same name to that table's parenthesised
' column-definition list. Each block sets the version through the indexer and then adds the column
' list, so both entries for a table sit side by side under the identical key string. The statement
' collection is emptied first and refilled in a fixed order, and a final call runs after the main
' list. Nothing is executed against a database here; the method only stores text and numbers for
' later use.
Imports System.Data.SQLite
Imports Ralvaria.DatabaseSync

Partial Module modDatabaseXPE    

#Region "Create Tables"
    ''' <summary>
    ''' Rebuilds the table definitions on each call. The version collection is written with the
    ''' indexer, which inserts a missing key or overwrites an existing one, while the statement
    ''' collection is filled with Add. That difference is why only the statement collection needs
    ''' emptying before the Adds run.
    ''' </summary>
    Public Sub CreateTableStatementsSQLite()
        ' Only the statement collection is emptied. Version entries already present for keys not
        ' assigned below are left as they were, and the assignments below simply overwrite their
        ' own keys. Because of this Clear, each Add that follows starts against an empty
        ' collection, so none of the keys added here can already be present on a second call.
        g_htTableCreateStatements.Clear()

        ' Version numbers vary by table, from 1 here up to 68 for reader_profiles. Each one is set
        ' immediately before the Add with the same key string. When a column list is edited, the
        ' number paired with it by that shared key is the one that sits beside it.
        g_htTableVersions("activity_attachments") = 1
        ' Each value holds only the column list in parentheses, with no CREATE TABLE keyword and
        ' no table name; the key supplies the name. TICKS and BOOLEAN are not built-in SQLite
        ' types. SQLite derives an affinity from the declared name, and because neither name
        ' contains INT, CHAR, CLOB, TEXT, BLOB, REAL, FLOA or DOUB, both get NUMERIC affinity. The
        ' image column is declared BLOB, so bytes written there are kept unchanged.
        g_htTableCreateStatements.Add("activity_attachments", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), updated_at TICKS, deleted_at TICKS,created_at TICKS, activity_id INTEGER(11), activity_type INTEGER(4), processed  BOOLEAN DEFAULT 0 NOT NULL, image BLOB)")

        g_htTableVersions("client_settings") = 5
        ' The name column uses COLLATE NOCASE, so equality tests, ORDER BY and any index on it
        ' fold ASCII letter case; for example, 'Default' = 'DEFAULT' is true in a WHERE clause.
        ' layout_locked puts NOT NULL before DEFAULT. SQLite accepts column constraints in either
        ' order, so this means the same as the "DEFAULT 0 NOT NULL" form used elsewhere.
        g_htTableCreateStatements.Add("client_settings", "(id INTEGER PRIMARY KEY, name VARCHAR(255) COLLATE NOCASE, startup_page INTEGER DEFAULT 0,activity_columns TEXT,enabled_pages TEXT,layout_locked BOOLEAN NOT NULL DEFAULT 0,enabled_reports TEXT,enabled_bdf TEXT,allow_update_badge BOOLEAN DEFAULT 0,updated_at TICKS, deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("fingerprints") = 1
        ' SQLite ignores the width in INTEGER(11), so user_id has the same INTEGER affinity as
        ' finger and can hold any 64-bit integer. For example, 12345678901 fits despite the 11.
        ' template and raw_data are BLOB columns and store whatever bytes are bound to them.
        g_htTableCreateStatements.Add("fingerprints", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), finger INTEGER, user_id INTEGER(11), updated_at TICKS, deleted_at TICKS,created_at TICKS, template_type VARCHAR(255), template BLOB, raw_data BLOB)")

        g_htTableVersions("verify_activities") = 2
        ' entry_granted and processed are NOT NULL with a default of 0. An insert that omits them
        ' stores 0, but an insert that passes NULL explicitly fails, because a default covers only
        ' omitted columns. notes has no default, so it stays NULL unless it is written.
        g_htTableCreateStatements.Add("verify_activities", "(id INTEGER PRIMARY KEY, badge_no VARCHAR(255), reader_id INTEGER(11), user_id INTEGER(11), entry_granted BOOLEAN DEFAULT 0 NOT NULL, zone_id INTEGER(11), processed BOOLEAN DEFAULT 0 NOT NULL,timestamp TICKS, updated_at TICKS, created_at TICKS, deleted_at TICKS,notes TEXT)")

        g_htTableVersions("activities_for_data_managers") = 2
        ' dm_guid is declared GUID, which under SQLite's affinity rules yields NUMERIC affinity. A
        ' text value written to a NUMERIC column is converted only if it reads as a well-formed
        ' number, so a hyphenated GUID string is stored as text.
        g_htTableCreateStatements.Add("activities_for_data_managers", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), activity_id INTEGER(11), activity_type INTEGER(11), dm_guid GUID,processed BOOLEAN DEFAULT 0 NOT NULL,updated_at TICKS, deleted_at TICKS,created_at TICKS )")

        g_htTableVersions("badge_activities") = 7
        ' This table is at version 7. It stores reader, door, user and badge ids next to text
        ' copies such as badge_no, user_name and company. No column in this method declares a
        ' REFERENCES clause, so SQLite checks none of these ids against other tables, and a copied
        ' name can differ from the linked record. retry_count and vehicle_id default to 0 but
        ' remain nullable.
        g_htTableCreateStatements.Add("badge_activities", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), reader_id INTEGER(11), door_id INTEGER(11), user_id INTEGER(11), badge_id INTEGER(11), entry_granted BOOLEAN DEFAULT 0 NOT NULL, zone_start_id INTEGER(11), zone_end_id INTEGER(11), paired_activity_id INTEGER(11), processed BOOLEAN DEFAULT 0 NOT NULL,retry_count INTEGER(11) DEFAULT 0,vehicle_id INTEGER DEFAULT 0,badge_no VARCHAR(255),user_name VARCHAR(255),updated_at TICKS, created_at TICKS, timestamp TICKS, deleted_at TICKS,auto_exit BOOLEAN DEFAULT 0 NOT NULL,notes TEXT,reader_gps VARCHAR(255),reader_gps_notes VARCHAR(255),ignore_occupancy_update BOOLEAN DEFAULT 0 NOT NULL,company VARCHAR(50),full_text TEXT)")

        g_htTableVersions("activity_form_fields") = 3
        ' The name column is NOT NULL UNIQUE without NOCASE, so uniqueness uses the default BINARY
        ' collation. 'Temp' and 'temp' can both exist, while inserting 'Temp' twice raises a
        ' constraint error. The trailing space after the closing parenthesis is whitespace that
        ' SQLite ignores.
        g_htTableCreateStatements.Add("activity_form_fields", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(55) NOT NULL UNIQUE, prompt VARCHAR(255), input_field_type INTEGER DEFAULT 0, field_type_data VARCHAR(255), is_required BOOLEAN DEFAULT 1 NOT NULL, support_bt_device BOOLEAN DEFAULT 0 NOT NULL, validation_type INTEGER, validation_success_value VARCHAR(255), created_at TICKS, updated_at TICKS, deleted_at TICKS) ")

        g_htTableVersions("form_field_responses") = 4
        ' was_valid defaults to 1 and is nullable, so a response inserted without it is recorded
        ' as valid. SQLite does not enforce VARCHAR(255), so a 300-character value is stored in
        ' full.
        g_htTableCreateStatements.Add("form_field_responses", "(id INTEGER PRIMARY KEY, user_id INTEGER, badge_activity_id INTEGER, activity_form_field_id INTEGER, reader_id INTEGER, value VARCHAR(255), was_valid BOOLEAN DEFAULT 1, invalid_reason VARCHAR(255), created_at TICKS, updated_at TICKS, deleted_at TICKS) ")

        g_htTableVersions("musters") = 2
        ' From here on, some lists are Visual Basic multi-line string literals. Their line breaks
        ' and leading spaces become part of the stored string, and SQLite parses them as ordinary
        ' whitespace. muster_site_id defaults to -1 rather than NULL, so a filter "muster_site_id
        ' IS NULL" skips rows inserted without it, while a filter "= -1" finds them.
        g_htTableCreateStatements.Add("musters", "(id INTEGER PRIMARY KEY, 
  name VARCHAR(255) COLLATE NOCASE,
  description TEXT,
  muster_site_id INTEGER DEFAULT -1,
  created_at TICKS,
  updated_at TICKS,
  date_start TICKS,
  date_end TICKS)")

        g_htTableVersions("map_views") = 1
        ' muster_site_id and map_id both default to -1. A view inserted with only a name therefore
        ' carries -1 in both, and joining on either id matches no row whose INTEGER PRIMARY KEY
        ' was assigned automatically, since those start at 1.
        g_htTableCreateStatements.Add("map_views", "(id INTEGER PRIMARY KEY, 
  external_id VARCHAR(255),
  external_data VARCHAR(255),
  name VARCHAR(255) COLLATE NOCASE,
  muster_site_id INTEGER DEFAULT -1,
  map_id INTEGER DEFAULT -1,
  created_at TICKS,
  updated_at TICKS,
  deleted_at TICKS)")

        g_htTableVersions("map_view_objects") = 4
        ' Most numeric columns here default to -1, including map_loc_x, map_loc_y, height, width,
        ' z_order and both colours. The exceptions are fixed_location, which defaults to 1, and
        ' exclude_from_details, which defaults to 0. Because -1 is an ordinary stored integer, a
        ' width of -1 cannot be told apart from an unset width by a NULL test. SQLite does not
        ' validate polygon_json as JSON.
        g_htTableCreateStatements.Add("map_view_objects", "(id INTEGER PRIMARY KEY, 
        external_id VARCHAR(255),
        external_data VARCHAR(255),
        name VARCHAR(255),
        exclude_from_details BOOLEAN DEFAULT 0,
        map_view_id INTEGER DEFAULT -1,
        record_type INTEGER DEFAULT -1,
        record_id INTEGER DEFAULT -1,
        fixed_location BOOLEAN DEFAULT 1, 
        map_loc_x INTEGER DEFAULT -1,
        map_loc_y INTEGER DEFAULT -1,
        height INTEGER DEFAULT -1,
        width INTEGER DEFAULT -1,
        z_order INTEGER DEFAULT -1,
        foreColor INTEGER DEFAULT -1,
        backColor INTEGER DEFAULT -1,
        polygon_json TEXT,
        child_map_view_id INTEGER DEFAULT -1,
        created_at TICKS,
        updated_at TICKS,
        deleted_at TICKS)")

        g_htTableVersions("map_view_summaries") = 4
        ' query_sql holds SQL text as plain data, and the schema places no limit on it.
        ' display_order defaults to 0 while the id columns default to -1, so summaries inserted
        ' without an order all share 0, and their relative order then depends on any secondary key
        ' the query supplies.
        g_htTableCreateStatements.Add("map_view_summaries", "(id INTEGER PRIMARY KEY,
        external_id VARCHAR(255),
        external_data VARCHAR(255),  
        map_view_id INTEGER DEFAULT -1,
        name VARCHAR(255) COLLATE NOCASE,
        query_sql TEXT,
        color INTEGER DEFAULT -1,
        child_map_view_id INTEGER DEFAULT -1,
        display_order INTEGER DEFAULT 0,
        created_at TICKS,
        updated_at TICKS,
        deleted_at TICKS)")

        g_htTableVersions("muster_sites") = 3
        ' set_to_original_zone_on_finish is NOT NULL with a default of 0. This literal ends with a
        ' newline and spaces before the closing parenthesis; SQLite treats those as whitespace.
        g_htTableCreateStatements.Add("muster_sites", "(id INTEGER PRIMARY KEY, 
  external_id VARCHAR(255), 
  external_data VARCHAR(255),
  name VARCHAR(255) COLLATE NOCASE,
  admin_emails TEXT DEFAULT '',
  set_to_original_zone_on_finish BOOLEAN DEFAULT 0 NOT NULL,
  updated_at TICKS, 
  deleted_at TICKS,
  created_at TICKS 
  )")

        g_htTableVersions("muster_sites_monitored_zones") = 1
        ' This table and the two that follow share one shape: a site id plus one other id, each
        ' defaulting to -1. No UNIQUE constraint covers the pair, so the same site and zone can be
        ' inserted twice, and a count of rows per site then counts that zone twice.
        g_htTableCreateStatements.Add("muster_sites_monitored_zones", "(id INTEGER PRIMARY KEY, 
  external_id VARCHAR(255), 
  external_data VARCHAR(255),
  muster_site_id INTEGER DEFAULT -1,
  zone_id INTEGER DEFAULT -1,
  updated_at TICKS, 
  deleted_at TICKS,
  created_at TICKS 
  )")

        g_htTableVersions("muster_sites_muster_to_zones") = 1
        ' This layout is identical to the monitored-zones table above, with muster_site_id and
        ' zone_id both defaulting to -1, and it also starts at version 1.
        g_htTableCreateStatements.Add("muster_sites_muster_to_zones", "(id INTEGER PRIMARY KEY, 
  external_id VARCHAR(255), 
  external_data VARCHAR(255),
  muster_site_id INTEGER DEFAULT -1,
  zone_id INTEGER DEFAULT -1,
  updated_at TICKS, 
  deleted_at TICKS,
  created_at TICKS 
  )")

        g_htTableVersions("muster_sites_readers") = 1
        ' Like the two tables above it, except that the second id is reader_id. Neither id column
        ' is NOT NULL, so an explicit NULL is accepted in place of the -1 default.
        g_htTableCreateStatements.Add("muster_sites_readers", "(id INTEGER PRIMARY KEY, 
  external_id VARCHAR(255), 
  external_data VARCHAR(255),
  muster_site_id INTEGER DEFAULT -1,
  reader_id INTEGER DEFAULT -1,
  updated_at TICKS, 
  deleted_at TICKS,
  created_at TICKS 
  )")

        g_htTableVersions("groups") = 2
        ' is_default and allows_reader_login are NOT NULL with a default of 0. No UNIQUE or CHECK
        ' constraint limits how many groups carry is_default = 1, so several groups can be marked
        ' as the default at once.
        g_htTableCreateStatements.Add("groups", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), name VARCHAR(255) COLLATE NOCASE,updated_at TICKS, deleted_at TICKS,created_at TICKS, is_default BOOLEAN DEFAULT 0 NOT NULL,allows_reader_login BOOLEAN DEFAULT 0 NOT NULL)")

        g_htTableVersions("groups_users") = 2
        ' activation_date and expiration_date are TICKS columns with NUMERIC affinity. An integer
        ' written there stays an integer, and text that does not look like a number stays text. In
        ' SQLite's comparison order every integer sorts before any text, so mixed values compare
        ' by kind first.
        g_htTableCreateStatements.Add("groups_users", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), group_id INTEGER(11),user_id INTEGER(11),activation_date TICKS,expiration_date TICKS,updated_at TICKS, deleted_at TICKS,created_at TICKS )")

        g_htTableVersions("groups_zones") = 2
        ' groups_zones and users_zones below have the same layout except for group_id versus
        ' user_id. Each carries a timezone_id that is nullable and has no default.
        g_htTableCreateStatements.Add("groups_zones", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), group_id INTEGER(11),zone_id INTEGER(11),timezone_id INTEGER(11),updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("users_zones") = 2
        g_htTableCreateStatements.Add("users_zones", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), user_id INTEGER(11),zone_id INTEGER(11),timezone_id INTEGER(11),updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("messages") = 2
        ' acknowledged defaults to 0 but, unlike most flags here, is nullable. A row can therefore
        ' hold NULL, 0 or 1, and "WHERE acknowledged = 0" does not return rows holding NULL.
        g_htTableCreateStatements.Add("messages", "(id INTEGER PRIMARY KEY, message_type INTEGER(11),content TEXT,created_by INTEGER(11),updated_at TICKS,deleted_at TICKS,created_at TICKS,acknowledged BOOLEAN DEFAULT 0,user_id INTEGER(11),door_id INTEGER(11),reader_id INTEGER(11),timestamp TICKS,server_generated INTEGER(11))")

        g_htTableVersions("download_files") = 3
        ' file_data is a BLOB column, and version is VARCHAR, so it is stored and compared as
        ' text. Under text ordering, '10' sorts before '9'.
        g_htTableCreateStatements.Add("download_files", "(id INTEGER PRIMARY KEY, file_name VARCHAR(255),version VARCHAR(255),file_type VARCHAR(11),file_data BLOB,additional_arguments TEXT,updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("muster_activities") = 7
        ' entry_granted here defaults to 1, whereas badge_activities and verify_activities default
        ' it to 0. A muster row inserted without the flag is therefore stored as granted.
        g_htTableCreateStatements.Add("muster_activities", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), muster_id INTEGER(11), muster_site_id INTEGER(11), reader_id INTEGER(11), zone_start_id INTEGER(11), zone_end_id INTEGER(11), entry_granted BOOLEAN DEFAULT 1 NOT NULL,badge_no VARCHAR(255),status VARCHAR(255),user_id INTEGER(11), user_name VARCHAR(255),processed BOOLEAN DEFAULT 0 NOT NULL,gps VARCHAR(255),updated_at TICKS,created_at TICKS,deleted_at TICKS,timestamp TICKS)")

        g_htTableVersions("reader_activities") = 1
        ' reader_activities tracks login and logout separately, with two NOT NULL processed flags
        ' defaulting to 0. success defaults to 1.
        g_htTableCreateStatements.Add("reader_activities", "(id INTEGER PRIMARY KEY, reader_id INTEGER(11),user_id INTEGER(11),door_id INTEGER(11),badge_no VARCHAR(255),success BOOLEAN DEFAULT 1 NOT NULL,logged_in_at TICKS,logged_out_at TICKS,door_last_updated_at TICKS,reader_last_active_at TICKS,login_processed BOOLEAN DEFAULT 0 NOT NULL,logout_processed BOOLEAN DEFAULT 0 NOT NULL,created_at TICKS,updated_at TICKS)")

        g_htTableVersions("freedom_memory") = 1
        ' memory is declared VARBINARY. That name contains none of SQLite's affinity keywords, so
        ' the column gets NUMERIC affinity. A byte array bound as a blob is still stored
        ' unchanged, because affinity conversion applies only to text values.
        g_htTableCreateStatements.Add("freedom_memory", "(id INTEGER PRIMARY KEY, rfid_reader_id INTEGER, memory VARBINARY, badges_on_board INTEGER, badge_length INTEGER, last_byte_read INTEGER, created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("reader_types") = 1
        ' min_antenna_number and max_antenna_number have no CHECK relating them, so a row with a
        ' minimum above its maximum is accepted.
        g_htTableCreateStatements.Add("reader_types", "(id INTEGER PRIMARY KEY,  name VARCHAR(255) COLLATE NOCASE, is_rfid_reader BOOLEAN DEFAULT 0 NOT NULL, min_antenna_number INTEGER(11), max_antenna_number INTEGER(11), created_at TICKS, updated_at TICKS, deleted_at TICKS )")

        ' reader_profiles is at version 68, far above the other tables, and its single-line column
        ' list is by far the longest. Most of its settings columns carry their own default, so a
        ' profile inserted with just a name still gets a value for each of them.
        g_htTableVersions("reader_profiles") = 68
        ' Worked example: inserting only name = 'Gate' gives startup_mode 'ENTRY' and
        ' result_display_time the text '8000'. It also gives rfid_smoothing_coefficient 0.8 from
        ' the literal .8, difference_required_to_process 0.3, and -1 in each bio_*_index column.
        ' Flags declared NOT NULL, such as ocr_read_single_line, reject an explicit NULL, while
        ' earlier flags without NOT NULL accept one. DEFAULT NULL on muster_custom_list_sql
        ' behaves the same as having no default.
        g_htTableCreateStatements.Add("reader_profiles", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255) COLLATE NOCASE,created_at TICKS, updated_at TICKS, deleted_at TICKS, allow_user_set_manway BOOLEAN DEFAULT 1,set_manway_from_tags BOOLEAN DEFAULT 0,inactivity_time INTEGER DEFAULT 0,data_update_freq DOUBLE DEFAULT 0,startup_mode VARCHAR(255) DEFAULT 'ENTRY',check_wireless BOOLEAN DEFAULT 1,check_power_status BOOLEAN DEFAULT 1,disable_when_not_connected BOOLEAN DEFAULT 0,display_images BOOLEAN DEFAULT 1,report_non_employee_badges BOOLEAN DEFAULT 0,report_non_employee_badge_action INTEGER DEFAULT 0,default_facility_code VARCHAR(255) DEFAULT '1',logo_file BLOB,use_logo_file BOOLEAN DEFAULT 0,logo_height INTEGER DEFAULT 0,enable_quitting BOOLEAN DEFAULT 1,enable_musters BOOLEAN DEFAULT 0,disable_server_comms BOOLEAN DEFAULT 0,disable_login BOOLEAN DEFAULT 1,result_display_time VARCHAR(255) DEFAULT '8000',freedom_access BOOLEAN DEFAULT 0,activity_view BOOLEAN DEFAULT 0,occupancy_view BOOLEAN DEFAULT 0,default_wiegand_format VARCHAR(255) DEFAULT 'Wiegand26',enable_enrollment BOOLEAN DEFAULT 0,enrollment_only BOOLEAN DEFAULT 0,use_timekeeping BOOLEAN DEFAULT 0,hide_taskbar BOOLEAN DEFAULT 1,allow_user_toggle_taskbar BOOLEAN DEFAULT 0,use_fp_for_enroll BOOLEAN DEFAULT 0, use_fp_for_verify BOOLEAN DEFAULT 0,use_barcode BOOLEAN DEFAULT 0,add_certificate BOOLEAN DEFAULT 0,add_certificate_only BOOLEAN DEFAULT 0,verify_certificate BOOLEAN DEFAULT 0,use_smartcard BOOLEAN DEFAULT 0,smartcard_type INTEGER(11) DEFAULT 0,use_gao_reader BOOLEAN DEFAULT 0,use_iclass_reader BOOLEAN DEFAULT 0,use_pcsc_fascn_reader BOOLEAN DEFAULT 0,use_pcsc_mifare_reader BOOLEAN DEFAULT 0,pcsc_reader_format INTEGER DEFAULT 0,daily_handheld_update BOOLEAN DEFAULT 0,database_password BOOLEAN DEFAULT 0,encrypt_database BOOLEAN DEFAULT 1,encrypt_database_with_password BOOLEAN DEFAULT 0,enable_verification BOOLEAN DEFAULT 0,enable_entry_exit BOOLEAN DEFAULT 1,enable_auto_entry_exit BOOLEAN DEFAULT 0,enable_muster_only BOOLEAN DEFAULT 0,enable_biometric BOOLEAN DEFAULT 0,bio_match_to_index INTEGER DEFAULT -1,bio_engine_index INTEGER DEFAULT -1,bio_sensor_index INTEGER DEFAULT -1,bio_match_type_index INTEGER DEFAULT -1,bio_template_type_index INTEGER DEFAULT -1,bio_credential_index INTEGER DEFAULT -1,bio_read_key VARCHAR(255),bio_write_key VARCHAR(255),bio_starting_page INTEGER DEFAULT 0,bio_application_id INTEGER DEFAULT 0,bio_number_of_pages INTEGER DEFAULT 0,bio_number_of_bytes INTEGER DEFAULT 0,bio_match_quality INTEGER DEFAULT 0,bio_require_pin BOOLEAN DEFAULT 0,bio_scramble_pin BOOLEAN DEFAULT 0,display_verification_success TEXT,display_verification_user_not_found TEXT,display_verification_user_not_allowed TEXT,verification_methods VARCHAR(255) DEFAULT 'door_reader',allow_finishing_muster BOOLEAN DEFAULT 0,muster_enable_missing_search BOOLEAN DEFAULT 0,enable_reader_stream BOOLEAN DEFAULT 1,show_search_users BOOLEAN DEFAULT 1,update_lists_on_double_click BOOLEAN DEFAULT 1,mustering_group_id INTEGER DEFAULT -1,setup_password VARCHAR(16) DEFAULT '',fascn_format TEXT,anti_passback_enabled BOOLEAN DEFAULT 0,anti_passback_ignore_exit BOOLEAN DEFAULT 0,use_big_keyboard BOOLEAN DEFAULT 1,manual_search_default VARCHAR(12) DEFAULT 'Last Name',custom_display_sql1 TEXT,custom_display_sql2 TEXT,custom_display_sql1_enabled BOOLEAN DEFAULT 0,custom_display_sql2_enabled BOOLEAN DEFAULT 0,custom_colors VARCHAR(255) DEFAULT '',muster_antipassback BOOLEAN DEFAULT 0,images_storage_location VARCHAR(255) DEFAULT '',search_employee_no_instead_of_badge_no BOOLEAN DEFAULT 0,lookup_user_by_badge_and_facility BOOLEAN DEFAULT 0,activity_photos BOOLEAN DEFAULT 0,fingerprint_lookup BOOLEAN DEFAULT 0,iris_lookup BOOLEAN DEFAULT 0,visitor_name_entry BOOLEAN DEFAULT 0,destination_entry BOOLEAN DEFAULT 0,multiple_occupancy BOOLEAN DEFAULT 0,visitor_badge_types VARCHAR(255) DEFAULT '',enable_idscan_dotnet BOOLEAN DEFAULT 0,assign_temp_visitor_badges BOOLEAN DEFAULT 0,extended_visitor_fields BOOLEAN DEFAULT 0,visitor_profile_id INTEGER DEFAULT -1,check_watch_lists_for_address BOOLEAN DEFAULT 0,check_watch_lists_for_name BOOLEAN DEFAULT 0,mifare_key_a TEXT DEFAULT '',mifare_key_b TEXT DEFAULT '',mifare_settings TEXT DEFAULT '',power_off_interval INTEGER DEFAULT 0,send_xpe_to_xpress_freedom BOOLEAN DEFAULT 0,allow_expiration_dates_in_format VARCHAR(55) DEFAULT '',need_pass_set_door BOOLEAN DEFAULT 0,need_pass_occupancy BOOLEAN DEFAULT 0,need_pass_activity BOOLEAN DEFAULT 0,need_pass_entry_exit BOOLEAN DEFAULT 0,need_pass_muster BOOLEAN DEFAULT 0,need_pass_verification BOOLEAN DEFAULT 0,need_pass_enroll BOOLEAN DEFAULT 0,need_pass_set_zone BOOLEAN DEFAULT 0,need_pass_freedom BOOLEAN DEFAULT 0,need_pass_search_users BOOLEAN DEFAULT 0,pass_set_door VARCHAR(55) DEFAULT '',pass_occupancy VARCHAR(55) DEFAULT '',pass_activity VARCHAR(55) DEFAULT '',pass_entry_exit VARCHAR(55) DEFAULT '',pass_muster VARCHAR(55) DEFAULT '',pass_verification VARCHAR(55) DEFAULT '',pass_enroll VARCHAR(55) DEFAULT '',pass_set_zone VARCHAR(55) DEFAULT '',pass_freedom VARCHAR(55) DEFAULT '',pass_search_users VARCHAR(55) DEFAULT '',rfid_download_interval INTEGER DEFAULT 5,rfid_trend_interval_timeout INTEGER DEFAULT 4000,rfid_trend_percentage_threshold INTEGER DEFAULT 75,rfid_evaluation_interval INTEGER DEFAULT 1830,rfid_trend_threshold_min_scans INTEGER DEFAULT 50,rfid_smoothing_coefficient DOUBLE DEFAULT .8,rfid_number_of_null_values_to_average_scans INTEGER DEFAULT 2,rfid_number_of_trailing_null_values_to_cut INTEGER DEFAULT 1,rfid_require_activity_from_both_entry_and_exit BOOLEAN DEFAULT 1,rfid_debug_rfid BOOLEAN DEFAULT 0,image_row_height INTEGER DEFAULT 65,grid_row_height INTEGER DEFAULT 25,max_users_on_grid INTEGER DEFAULT 250,auto_exit_after_not_seen INTEGER DEFAULT 0,minimum_seconds_between_activities INTEGER DEFAULT 60,trend_evaluation_method INTEGER DEFAULT 0,difference_required_to_process DOUBLE DEFAULT .3,override_intervals TEXT DEFAULT '',rfid_same_side_entry_check_under DOUBLE DEFAULT .5,rfid_outside_scans_to_average_for_same_side INTEGER DEFAULT 2,event_duration_hours INTEGER DEFAULT 0,event_error_message TEXT DEFAULT '',require_scan_for_badges BOOLEAN DEFAULT 0,culture_code VARCHAR(12) DEFAULT '',enable_events BOOLEAN DEFAULT 0,status_access_granted_entry TEXT DEFAULT '',status_access_granted_exit TEXT DEFAULT '',status_access_denied TEXT DEFAULT '',status_user_not_found TEXT DEFAULT '',barcode_only_numeric BOOLEAN DEFAULT 0,muster_remain_in_zone BOOLEAN DEFAULT 0,ssl_protocol INTEGER DEFAULT -1,allow_users_to_trust_certificates BOOLEAN DEFAULT 1,invalid_colors TEXT DEFAULT '',fp_max_retries INTEGER DEFAULT 0,parse_identiv_card_number BOOLEAN DEFAULT 0,identiv_formats VARCHAR(55) DEFAULT '',barcode_lookup_field VARCHAR(55) DEFAULT '',display_employee_no_instead BOOLEAN DEFAULT 0,require_biometric_on_exit BOOLEAN DEFAULT 0,allow_search_of_invalid_badge BOOLEAN DEFAULT 0,auto_search_users BOOLEAN DEFAULT 0,validate_biometric_from_card BOOLEAN DEFAULT 0,fingerprint_timeout INTEGER DEFAULT 10000,lock_device_after_minutes_not_connected_to_server INTEGER DEFAULT 0,disable_launcher BOOLEAN DEFAULT 0,notify_last_sync_mins INTEGER DEFAULT 0,disable_scan_mins INTEGER DEFAULT 0,wipe_handheld_mins INTEGER DEFAULT 0,use_text_size BOOLEAN DEFAULT 0,text_size INTEGER DEFAULT 1,first_name_first BOOLEAN DEFAULT 0,last_name_first BOOLEAN DEFAULT 1,swipe_to_muster BOOLEAN DEFAULT 0,enable_grabba BOOLEAN DEFAULT 0,use_ocr_scan BOOLEAN DEFAULT 0,ocr_read_single_line BOOLEAN DEFAULT 1 NOT NULL,ocr_character_type_regex VARCHAR(55) DEFAULT '',barcode_regex VARCHAR(55) DEFAULT '',barcode_prefix VARCHAR(55) DEFAULT '',barcode_postfix VARCHAR(55) DEFAULT '',ocr_prefix VARCHAR(55) DEFAULT '',ocr_postfix VARCHAR(55) DEFAULT '',form_fields_displayed VARCHAR(255) DEFAULT '',form_field_title VARCHAR(55) DEFAULT 'Questionnaire',reader_validation_sounds VARCHAR(55) DEFAULT '1;2;3',reauthentication_time INTEGER DEFAULT 0 NOT NULL,activity_on_guard_log_in_out BOOLEAN DEFAULT 0 NOT NULL,disable_exit_mode BOOLEAN DEFAULT 0 NOT NULL,enable_form_field_on_entry BOOLEAN DEFAULT 0 NOT NULL,enable_form_field_on_exit BOOLEAN DEFAULT 0 NOT NULL,enable_multi_user_entry_exit BOOLEAN DEFAULT 0 NOT NULL,show_and_sort_by_last_reader_scan BOOLEAN DEFAULT 0 NOT NULL,muster_custom_list_sql TEXT DEFAULT NULL,muster_custom_display_sql TEXT DEFAULT NULL,muster_custom_list_alignment VARCHAR(255) DEFAULT '',muster_custom_list_size VARCHAR(15) DEFAULT '',custom_badge_layouts VARCHAR(255) DEFAULT '',sync_device_time_to_server BOOLEAN DEFAULT 0 NOT NULL,custom_access_granted_sound TEXT DEFAULT '',custom_access_denied_sound TEXT DEFAULT '',custom_user_not_found_sound TEXT DEFAULT '',custom_exit_granted_sound TEXT DEFAULT '',enable_validation_tts BOOLEAN DEFAULT 0 NOT NULL,soft_anti_passback_interval INTEGER DEFAULT 0,soft_anti_passback_enabled BOOLEAN DEFAULT 0,status_anti_passback TEXT DEFAULT '',status_soft_anti_passback TEXT DEFAULT '',enable_multi_user_temperature_scan BOOLEAN DEFAULT 0 NOT NULL,enable_external_devices_setup BOOLEAN DEFAULT 0 NOT NULL,disable_form_field_prompt_hours INTEGER DEFAULT 0,check_date_field VARCHAR(55) DEFAULT '',check_date_message VARCHAR(255) DEFAULT '',prompt_form_field_once_daily BOOLEAN DEFAULT 0,json_settings TEXT DEFAULT '' )")

        g_htTableVersions("reader_profiles_json") = 1
        ' Settings here sit in a single TEXT column, and SQLite does not parse them.
        ' reader_profiles separately ends with its own json_settings column.
        g_htTableCreateStatements.Add("reader_profiles_json", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255) COLLATE NOCASE,settings TEXT DEFAULT '',created_at TICKS, updated_at TICKS, deleted_at TICKS) ")

        g_htTableVersions("server_activities") = 2
        ' SQLite ignores the width in active INTEGER(1), so a value such as 5 is stored as-is.
        ' in_or_out and success default to 0 and are nullable.
        g_htTableCreateStatements.Add("server_activities", "(id INTEGER PRIMARY KEY, user_id INTEGER(11),login VARCHAR(255),source_ip VARCHAR(255),source_app VARCHAR(255),in_or_out BOOLEAN DEFAULT 0,login_type INTEGER(11),success BOOLEAN DEFAULT 0,timestamp TICKS,booted_at TICKS,checked_in_at TICKS,created_at TICKS,updated_at TICKS,active INTEGER(1))")

        g_htTableVersions("zones") = 4
        ' is_hazard_area defaults to 1, while the other NOT NULL flags here default to 0, so a
        ' zone inserted without it is stored with is_hazard_area set. parent_zone_id is a plain
        ' integer, so the schema does not prevent a zone from naming itself or forming a loop, and
        ' code that walks up parents cannot rely on the database to stop.
        g_htTableCreateStatements.Add("zones", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), external_data_3 VARCHAR(255), updated_at TICKS,deleted_at TICKS,created_at TICKS,name VARCHAR(255) COLLATE NOCASE,zone_outside BOOLEAN DEFAULT 0 NOT NULL,is_muster_point BOOLEAN DEFAULT 0 NOT NULL,is_hazard_area BOOLEAN DEFAULT 1 NOT NULL,is_inventory_area BOOLEAN DEFAULT 0 NOT NULL,polygon_json TEXT,polygon_color VARCHAR(255),map_id INTEGER,description TEXT,zone_type_id INTEGER(11),parent_zone_id INTEGER DEFAULT NULL, address TEXT, code VARCHAR(255))")

        g_htTableVersions("badge_types") = 2
        ' auto_exit_interval is a nullable integer with no CHECK tying it to
        ' auto_exit_on_interval. A badge type can therefore have the flag set and a NULL interval.
        g_htTableCreateStatements.Add("badge_types", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255),name VARCHAR(255) COLLATE NOCASE, description VARCHAR(255), is_uhf BOOLEAN DEFAULT 0 NOT NULL, uses_default_facility_code BOOLEAN DEFAULT 0 NOT NULL, default_facility_code INTEGER, wiegand_format_name VARCHAR(255), temporary BOOLEAN DEFAULT 0 NOT NULL, visitor BOOLEAN DEFAULT 0 NOT NULL, guest BOOLEAN DEFAULT 0 NOT NULL, badges_contain_battery BOOLEAN DEFAULT 0 NOT NULL, auto_exit_on_interval BOOLEAN DEFAULT 0 NOT NULL, auto_exit_interval INTEGER(11), created_at TICKS, updated_at TICKS, deleted_at TICKS )")

        g_htTableVersions("logins_ntids") = 1
        ' ntid is COLLATE NOCASE, so a lookup matches regardless of ASCII letter case, while sid
        ' uses the default case-sensitive comparison.
        g_htTableCreateStatements.Add("logins_ntids", "(id INTEGER PRIMARY KEY, login_id INTEGER(11), ntid VARCHAR(255) COLLATE NOCASE, sid VARCHAR(255), updated_at TICKS, created_at TICKS, deleted_at TICKS )")

        g_htTableVersions("activity_queue") = 2
        ' Because id is INTEGER PRIMARY KEY, it aliases the rowid. An insert that omits id
        ' receives one more than the largest existing id; for example, a queue whose highest id is
        ' 41 gives the next row 42.
        g_htTableCreateStatements.Add("activity_queue", "(id INTEGER PRIMARY KEY, message TEXT,client VARCHAR(255),is_rfid BOOLEAN DEFAULT 0 NOT NULL, created_at TICKS,updated_at TICKS)")

        g_htTableVersions("timezones") = 4
        ' name has NOT NULL followed by COLLATE NOCASE, so it must be supplied and compares
        ' without regard to ASCII case. enable_date_ranges defaults to 0.
        g_htTableCreateStatements.Add("timezones", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255) NOT NULL COLLATE NOCASE, description TEXT, issues_warning BOOLEAN DEFAULT 0 NOT NULL, warning_message VARCHAR(255), enable_date_ranges BOOLEAN DEFAULT 0 NOT NULL, created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("timezone_intervals") = 1
        ' start_time and end_time have no CHECK requiring start before end. Each weekday is its
        ' own NOT NULL flag defaulting to 0, so an interval inserted without naming days stores 0
        ' in all seven.
        g_htTableCreateStatements.Add("timezone_intervals", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), timezone_id INTEGER, start_time TICKS, end_time TICKS, monday BOOLEAN DEFAULT 0 NOT NULL,tuesday BOOLEAN DEFAULT 0 NOT NULL,wednesday BOOLEAN DEFAULT 0 NOT NULL,thursday BOOLEAN DEFAULT 0 NOT NULL,friday BOOLEAN DEFAULT 0 NOT NULL,saturday BOOLEAN DEFAULT 0 NOT NULL,sunday BOOLEAN DEFAULT 0 NOT NULL,created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("timezones_users") = 1
        ' external_status appears only in this table among the external_* columns. timezone_id and
        ' user_id are plain integers with no default.
        g_htTableCreateStatements.Add("timezones_users", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), external_status VARCHAR(255), timezone_id INTEGER, user_id INTEGER, created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("groups_readers") = 1
        ' groups_readers carries external_data through external_data_3 plus a nullable timezone_id
        ' for each group and reader pair.
        g_htTableCreateStatements.Add("groups_readers", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), external_data_3 VARCHAR(255), group_id INTEGER(11),reader_id INTEGER(11),timezone_id INTEGER(11),created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("alerts_muster_activities") = 1
        g_htTableCreateStatements.Add("alerts_muster_activities", "(id INTEGER PRIMARY KEY, alert_id INTEGER,muster_activity_id INTEGER,user_id INTEGER,created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("pre_registration") = 2
        ' external_id is VARCHAR(55) here, against 255 in most tables; SQLite enforces neither
        ' length. number_of_days and result are plain nullable integers.
        g_htTableCreateStatements.Add("pre_registration", "(id INTEGER PRIMARY KEY, external_id VARCHAR(55), external_data VARCHAR(255), sponsor_name VARCHAR(255), sponsor_id INTEGER, visitor_first_name VARCHAR(55), visitor_last_name VARCHAR(55), visitor_email VARCHAR(55), arrival_date TICKS, number_of_days INTEGER, image BLOB, result INTEGER, created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("twilio_messages_recieved") = 1
        ' The column names here are mixed case, such as Sid and FromPhone. SQLite matches column
        ' names without regard to case, so a query naming "sid" finds Sid. The key must be used
        ' exactly as spelled. Processed is NOT NULL with a default of 0.
        g_htTableCreateStatements.Add("twilio_messages_recieved", "(id INTEGER PRIMARY KEY, Sid VARCHAR(55), AccountSid VARCHAR(55), Body TEXT, DateCreated TICKS, DateSent TICKS, DateUpdated TICKS, Direction VARCHAR(55), FromPhone VARCHAR(55), Price DOUBLE, Status VARCHAR(55), ToPhone VARCHAR(55), Processed BOOLEAN DEFAULT 0 NOT NULL, created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("external_users") = 7
        ' This table has no created_at, updated_at or deleted_at columns. raw_card_scan is UNIQUE,
        ' but SQLite treats NULLs as distinct, so many rows without a scan can coexist while two
        ' rows with the same non-null scan conflict. The ten udf name and value pairs are flat
        ' columns.
        g_htTableCreateStatements.Add("external_users", "(id INTEGER PRIMARY KEY,first_name VARCHAR(55), last_name VARCHAR(55),employee_no VARCHAR(55),watch_list BOOLEAN DEFAULT 0 NOT NULL, picture VARBINARY,company_name VARCHAR(255),raw_card_scan VARCHAR(55) UNIQUE,expiration_date TICKS,user_type VARCHAR(255),mobile_phone VARCHAR(55),udf_name_1 VARCHAR(55),udf_value_1 VARCHAR(255),udf_name_2 VARCHAR(55),udf_value_2 VARCHAR(255),udf_name_3 VARCHAR(55),udf_value_3 VARCHAR(255),udf_name_4 VARCHAR(55),udf_value_4 VARCHAR(255),udf_name_5 VARCHAR(55),udf_value_5 VARCHAR(255),udf_name_6 VARCHAR(55),udf_value_6 VARCHAR(255),udf_name_7 VARCHAR(55),udf_value_7 VARCHAR(255),udf_name_8 VARCHAR(55),udf_value_8 VARCHAR(255),udf_name_9 VARCHAR(55),udf_value_9 VARCHAR(255),udf_name_10 VARCHAR(55),udf_value_10 VARCHAR(255))")

        g_htTableVersions("watch_lists") = 2
        ' play_sound defaults to 1, while always_deny and vibrate default to 0, all NOT NULL. A
        ' watch list inserted with only a name therefore plays a sound and neither denies nor
        ' vibrates.
        g_htTableCreateStatements.Add("watch_lists", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), always_deny BOOLEAN DEFAULT 0 NOT NULL, play_sound BOOLEAN DEFAULT 1 NOT NULL, vibrate BOOLEAN DEFAULT 0 NOT NULL, description TEXT, name VARCHAR(255), created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("events") = 2
        ' archived is declared "BOOLEAN BOOLEAN". SQLite accepts a multi-word type name and still
        ' assigns NUMERIC affinity, so the column stores 0 and 1 like the other flags.
        ' default_number_tickets is NOT NULL with a default of 1.
        g_htTableCreateStatements.Add("events", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), parent_id INTEGER,name VARCHAR(255), description TEXT, archived BOOLEAN BOOLEAN DEFAULT 0 NOT NULL,display_expected_users BOOLEAN DEFAULT 0 NOT NULL,single_scan_enabled BOOLEAN DEFAULT 0 NOT NULL,start_time TICKS, end_time TICKS, ticketing_enabled BOOLEAN DEFAULT 0 NOT NULL, default_number_tickets INTEGER DEFAULT 1 NOT NULL, created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("events_zones") = 1
        ' The events_* link tables share one shape: event_id plus one other id, with no UNIQUE on
        ' the pair. Only events_companies is at version 2.
        g_htTableCreateStatements.Add("events_zones", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), event_id INTEGER(11),zone_id INTEGER(11),updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("events_companies") = 2
        g_htTableCreateStatements.Add("events_companies", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), event_id INTEGER(11),company_id INTEGER(11),updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("events_groups") = 1
        g_htTableCreateStatements.Add("events_groups", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), event_id INTEGER(11),group_id INTEGER(11),updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("events_users") = 1
        g_htTableCreateStatements.Add("events_users", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), event_id INTEGER(11),user_id INTEGER(11),updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("event_activities") = 2
        ' valid is NOT NULL with a default of 0, so an activity inserted without it is stored as
        ' not valid. invalid_reason is nullable text.
        g_htTableCreateStatements.Add("event_activities", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), event_id INTEGER(11), reader_id INTEGER(11), zone_id INTEGER(11), badge_no VARCHAR(255),badge_id INTEGER(11), valid BOOLEAN DEFAULT 0 NOT NULL,invalid_reason VARCHAR(255),user_id INTEGER(11), user_name VARCHAR(255),processed BOOLEAN DEFAULT 0 NOT NULL,updated_at TICKS,created_at TICKS,timestamp TICKS, deleted_at TICKS)")

        g_htTableVersions("software_event_queue") = 3
        ' retry_count here is nullable with no default, unlike in badge_activities. In SQL, NULL +
        ' 1 is NULL, so "retry_count = retry_count + 1" leaves a fresh row at NULL unless the
        ' value is first set or wrapped in COALESCE.
        g_htTableCreateStatements.Add("software_event_queue", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), type VARCHAR(255), serialized_data TEXT, processed BOOLEAN DEFAULT 0 NOT NULL,retry_count INTEGER(11),last_error TEXT,serialized_data_mapped TEXT,remove_event BOOLEAN DEFAULT 0 NOT NULL,updated_at TICKS,created_at TICKS,deleted_at TICKS)")

        g_htTableVersions("holidays") = 1
        ' repeat_yearly is NOT NULL with a default of 0. start_date and end_date are TICKS columns
        ' with no ordering constraint.
        g_htTableCreateStatements.Add("holidays", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255),updated_at TICKS, deleted_at TICKS,created_at TICKS, start_date TICKS, end_date TICKS, repeat_yearly BOOLEAN DEFAULT 0 NOT NULL, description TEXT)")

        g_htTableVersions("groups_holidays") = 2
        ' groups_holidays ties a group, a timezone and a holiday by plain integer ids, all
        ' nullable.
        g_htTableCreateStatements.Add("groups_holidays", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), group_id INTEGER,timezone_id INTEGER,holiday_id INTEGER,updated_at TICKS, deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("timezone_dates") = 1
        g_htTableCreateStatements.Add("timezone_dates", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), timezone_id INTEGER,start_date TICKS, end_date TICKS, updated_at TICKS, deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("badge_invalid_statuses") = 1
        ' This list carries a trailing space after the closing parenthesis, which SQLite ignores.
        g_htTableCreateStatements.Add("badge_invalid_statuses", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255),updated_at TICKS, deleted_at TICKS,created_at TICKS) ")

        g_htTableVersions("udfs") = 3
        ' display_index defaults to 100, udf_type to 0, and both show_ flags to 0 NOT NULL. The
        ' lookup_table, lookup_field and lookup_value columns are VARCHAR(50).
        g_htTableCreateStatements.Add("udfs", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255) COLLATE NOCASE, display_index INTEGER DEFAULT 100, user_profile_ids VARCHAR(255) DEFAULT '', udf_type INTEGER DEFAULT 0, show_globally BOOLEAN DEFAULT 0 NOT NULL, show_status BOOLEAN DEFAULT 0 NOT NULL, lookup_table VARCHAR(50), lookup_field VARCHAR(50), lookup_value VARCHAR(50), updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("users_udfs") = 2
        ' value is VARCHAR(512), which SQLite does not enforce, and there is no UNIQUE on the
        ' user_id and udf_id pair.
        g_htTableCreateStatements.Add("users_udfs", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), user_id INTEGER, udf_id INTEGER, value VARCHAR(512), status VARCHAR(255), updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("datamanager_table_states") = 2
        ' name is UNIQUE COLLATE NOCASE, so 'Users' and 'users' collide. Inserting the second
        ' raises a constraint error, and INSERT OR REPLACE deletes the first row before storing
        ' the new one. The spaces after the opening parenthesis are ignored.
        g_htTableCreateStatements.Add("datamanager_table_states", "(  id INTEGER PRIMARY KEY, name VARCHAR(255) UNIQUE COLLATE NOCASE,value TEXT,dm_guid GUID,created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("startup_import_databases") = 2
        ' run_at_startup, run_as_activity and enabled are NOT NULL with a default of 0, and
        ' sync_order defaults to 0. last_run_at has no default and stays NULL until it is written.
        g_htTableCreateStatements.Add("startup_import_databases", "(id INTEGER PRIMARY KEY, name VARCHAR(255) DEFAULT '',enabled BOOLEAN DEFAULT 0 NOT NULL,run_at_startup BOOLEAN DEFAULT 0 NOT NULL,run_as_activity BOOLEAN DEFAULT 0 NOT NULL,sync_order INTEGER DEFAULT 0,run_interval VARCHAR(255) DEFAULT '',connection_type VARCHAR(255) DEFAULT '',connection_string TEXT DEFAULT '',test_query TEXT DEFAULT '',last_run_at TICKS,created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("startup_import_tables") = 4
        ' The limiting field, SQL and default columns repeat three times, as the plain names and
        ' with _2 and _3 suffixes. check_data_for_updated_at is the one NOT NULL flag here
        ' defaulting to 1. startup_import_id is a plain integer with no declared link.
        g_htTableCreateStatements.Add("startup_import_tables", "(id INTEGER PRIMARY KEY, table_order INTEGER(11) DEFAULT 0,startup_import_id INTEGER(11),table_id_prefix VARCHAR(255) DEFAULT '',table_name VARCHAR(255) DEFAULT '',import_sql TEXT DEFAULT '',limiting_field TEXT DEFAULT '',limiting_sql TEXT DEFAULT '',limiting_default TEXT DEFAULT '',limiting_field_2 TEXT DEFAULT '',limiting_sql_2 TEXT DEFAULT '',limiting_default_2 TEXT DEFAULT '',limiting_field_3 TEXT DEFAULT '',limiting_sql_3 TEXT DEFAULT '',limiting_default_3 TEXT DEFAULT '',picture_import_params TEXT DEFAULT '',mapping TEXT DEFAULT '',post_sql TEXT DEFAULT '',pre_sql TEXT DEFAULT '',query_with_datareader BOOLEAN DEFAULT 0 NOT NULL,check_data_for_updated_at BOOLEAN DEFAULT 1 NOT NULL,is_export BOOLEAN DEFAULT 0 NOT NULL,is_picture BOOLEAN DEFAULT 0 NOT NULL,delete_missing_records BOOLEAN DEFAULT 0 NOT NULL,external_id_field VARCHAR(255) DEFAULT '',created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("user_occupancy") = 1
        ' id here is INTEGER(11) NOT NULL without PRIMARY KEY, so it is not a rowid alias. SQLite
        ' keeps a separate hidden rowid, every insert must supply id, and two rows may hold the
        ' same id.
        g_htTableCreateStatements.Add("user_occupancy", "(id INTEGER(11) NOT NULL, external_id VARCHAR(255), external_data VARCHAR(255), current_zone_id INTEGER(11), current_zone_timestamp TICKS,last_seen_reader_id INTEGER(11),last_seen_timestamp TICKS,created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("users") = 14
        ' users is at version 14. active is NOT NULL with a default of 1, so an inserted user
        ' starts active. first_name and last_name compare without ASCII case, and fp1, fp2 and
        ' id_image keep BLOB data in the row itself. host_id DEFAULT NULL is equivalent to no
        ' default.
        g_htTableCreateStatements.Add("users", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), updated_at TICKS,deleted_at TICKS,guid VARCHAR(255),employee_no VARCHAR(55),active BOOLEAN DEFAULT 1 NOT NULL,first_name VARCHAR(255) COLLATE NOCASE,last_name VARCHAR(255) COLLATE NOCASE,mi VARCHAR(255),user_profile_id INTEGER(11),company_id INTEGER(11),email VARCHAR(255) DEFAULT '',telephone VARCHAR(255),created_by INTEGER(11),updated_by INTEGER(11),created_at TICKS,remember_token VARCHAR(255),remember_token_expires_at TICKS,picture_id INTEGER(11),drivers_license_number VARCHAR(255),drivers_license_state VARCHAR(255),telephone_cell VARCHAR(255),address_country VARCHAR(255),address_zip VARCHAR(255),address_city VARCHAR(255),address_state VARCHAR(255),title VARCHAR(255),salutation VARCHAR(255),gender VARCHAR(255),address_line_1 VARCHAR(255),address_line_2 VARCHAR(255),state VARCHAR(25),emergency_creation BOOLEAN DEFAULT 0 NOT NULL,start_date TICKS,end_date TICKS,watch_list_id INTEGER(11),is_visitor BOOLEAN DEFAULT 0 NOT NULL,is_host BOOLEAN DEFAULT 0 NOT NULL,host_id INTEGER DEFAULT NULL, nda_signed BOOLEAN DEFAULT 0 NOT NULL, raw_scan TEXT,fp1 BLOB,fp2 BLOB,id_image BLOB,last_form_field_response TICKS,client_settings_id INTEGER,default_entry_zone_id INTEGER,device_activation INTEGER,registration_expires_at TICKS)")

        g_htTableVersions("badges") = 6
        ' badge_no and raw_badge_data use COLLATE NOCASE, so a lookup for 'ab12' matches 'AB12'.
        ' badge_no has no UNIQUE constraint, so two badges may carry the same number. battery
        ' defaults to 0.
        g_htTableCreateStatements.Add("badges", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), updated_at TICKS,created_at TICKS,deleted_at TICKS,user_id INTEGER(11), badge_no VARCHAR(255) COLLATE NOCASE,raw_badge_data VARCHAR(255) COLLATE NOCASE,facility_code VARCHAR(40), badge_type_id INTEGER(11), badge_layout_id INTEGER(11),invalid VARCHAR(100) DEFAULT '',battery INTEGER(11) DEFAULT 0, activation_date TICKS, expiration_date TICKS,pin VARCHAR(40), pin_exempt BOOLEAN DEFAULT 0 NOT NULL,badge_field_data_1  VARCHAR(255),badge_field_data_2  VARCHAR(255),badge_field_data_3  VARCHAR(255))")

        g_htTableVersions("badge_layouts") = 4
        ' page_width and page_height are DOUBLE, which gives REAL affinity, so the default 11
        ' reads back as 11.0. top_margin, left_margin, landscape and layout_type are NOT NULL,
        ' with layout_type defaulting to 1.
        g_htTableCreateStatements.Add("badge_layouts", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data TEXT, external_data_2 TEXT, updated_at TICKS,created_at TICKS,deleted_at TICKS,name VARCHAR(255), top_margin DOUBLE NOT NULL DEFAULT 0, left_margin DOUBLE NOT NULL DEFAULT 0, landscape BOOLEAN NOT NULL DEFAULT 0, page_width DOUBLE DEFAULT 8.5, page_height DOUBLE DEFAULT 11, badge_data TEXT, query_string TEXT,query_string_client TEXT,type INTEGER,layout_type INTEGER NOT NULL DEFAULT 1)")

        g_htTableVersions("badge_layout_replace_text") = 2
        ' Unlike most tables, badge_layout_replace_text has external_id but no external_data
        ' column.
        g_htTableCreateStatements.Add("badge_layout_replace_text", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), updated_at TICKS,created_at TICKS,deleted_at TICKS,object_identifier INTEGER, badge_field VARCHAR(55), db_field VARCHAR(55), badge_layout_id INTEGER)")

        g_htTableVersions("roles") = 11
        ' The permission flags are INTEGER(1) NOT NULL DEFAULT 0, which gives INTEGER affinity,
        ' while the later flags use BOOLEAN, which gives NUMERIC affinity. For 0 and 1 both store
        ' integers, and the width 1 does not stop a value such as 2.
        g_htTableCreateStatements.Add("roles", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255) COLLATE NOCASE, is_admin INTEGER(1) NOT NULL DEFAULT 0, is_default INTEGER(1) NOT NULL DEFAULT 0, can_enter_exit_users INTEGER(1) NOT NULL DEFAULT 0, can_login_workforce INTEGER(1) NOT NULL DEFAULT 0, can_add_records INTEGER(1) NOT NULL DEFAULT 0,can_change_settings INTEGER(1) NOT NULL DEFAULT 0, can_check_inventory_in_and_out INTEGER(1) NOT NULL DEFAULT 0,can_delete_records INTEGER(1) NOT NULL DEFAULT 0,can_edit_records INTEGER(1) NOT NULL DEFAULT 0,can_set_badge_status INTEGER(1) NOT NULL DEFAULT 0,can_view_records INTEGER(1) NOT NULL DEFAULT 0,can_print_badges INTEGER(1) NOT NULL DEFAULT 0,client_settings_id INTEGER,time_card_admin BOOLEAN NOT NULL DEFAULT 0,receive_registration_email BOOLEAN NOT NULL DEFAULT 0,is_inspector BOOLEAN NOT NULL DEFAULT 0,enabled_features TEXT,updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("pictures") = 4
        ' picture is declared LONGVARBINARY, which gives NUMERIC affinity, yet bound blobs are
        ' stored unchanged. thumbnail and tiny are BLOB columns, and thumbnails_created is NOT
        ' NULL with a default of 0.
        g_htTableCreateStatements.Add("pictures", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), thumbnails_created BOOLEAN DEFAULT 0 NOT NULL, picture_size INTEGER(11),thumbnail_size INTEGER(11),tiny_size INTEGER(11),file_type VARCHAR(4),file_timestamp TICKS,employee_no VARCHAR(255), user_id INTEGER(11),updated_at TICKS,created_at TICKS,deleted_at TICKS,picture LONGVARBINARY,thumbnail BLOB,tiny BLOB)")

        g_htTableVersions("settings") = 2
        ' This table has the same shape as datamanager_table_states without dm_guid. Its
        ' case-insensitive UNIQUE name allows at most one row per setting name regardless of ASCII
        ' case.
        g_htTableCreateStatements.Add("settings", "(  id INTEGER PRIMARY KEY, name VARCHAR(255) UNIQUE COLLATE NOCASE,value TEXT,created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("companies") = 3
        ' can_issue_to, has_users, is_mfg and is_vendor all default to 1 NOT NULL, so a company
        ' inserted with only a name has all four set. The extra spaces before the types are
        ' ignored.
        g_htTableCreateStatements.Add("companies", "(id INTEGER PRIMARY KEY, external_id VARCHAR(55), external_data VARCHAR(255), name VARCHAR(255) NOT NULL COLLATE NOCASE,code VARCHAR(55), address TEXT,address_2 TEXT,city VARCHAR(55),state VARCHAR(55),zip VARCHAR(55),country TEXT,email VARCHAR(55),telephone VARCHAR(55),fax VARCHAR(55),contact VARCHAR(55),notes TEXT,can_issue_to BOOLEAN DEFAULT 1 NOT NULL,has_users    BOOLEAN DEFAULT 1 NOT NULL,is_mfg       BOOLEAN DEFAULT 1 NOT NULL,is_vendor    BOOLEAN DEFAULT 1 NOT NULL,vendor_no    VARCHAR(255) COLLATE NOCASE,created_by INTEGER(11),updated_by INTEGER(11),created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("badge_layouts_companies") = 2
        ' Nothing limits how many rows for one company carry is_default = 1.
        g_htTableCreateStatements.Add("badge_layouts_companies", "(  id INTEGER PRIMARY KEY, badge_layout_id INTEGER,company_id INTEGER,is_default BOOLEAN DEFAULT 0 NOT NULL,role_id INTEGER,created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("readers") = 15
        ' readers is at version 15. freedom_port and freedom_success are VARCHAR columns with
        ' numeric-looking defaults '80' and '2', so they are stored as text and come back as
        ' strings. muster_to_zone defaults to -1, and freedom_enqueue_requests defaults to 1.
        g_htTableCreateStatements.Add("readers", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), external_data_3 VARCHAR(255), name VARCHAR(255) COLLATE NOCASE,updated_at TICKS,created_at TICKS,deleted_at TICKS,external_muster_reader_id INTEGER(11),is_external_muster_reader BOOLEAN DEFAULT 0 NOT NULL,muster_to_zone INTEGER DEFAULT -1,rfid_reader_id INTEGER(11),rfid_requires_pairing BOOLEAN DEFAULT 0 NOT NULL,enable_same_zone_entry BOOLEAN DEFAULT 0 NOT NULL,rfid_process_as_trend BOOLEAN DEFAULT 0 NOT NULL,rfid_entry_mode INTEGER(11),rfid_asset_modes VARCHAR(40),xpt_rfid_assign_flag INTEGER DEFAULT 0 NOT NULL,location_id INTEGER,antenna_port INTEGER,power INTEGER,credential VARCHAR(255),guid VARCHAR(255),door_id INTEGER(11),zone_id INTEGER(11),group_id INTEGER(11),profile_id INTEGER(11),card_and_pin_mode INTEGER(11),server_reader BOOLEAN DEFAULT 0 NOT NULL,external_reader BOOLEAN DEFAULT 0 NOT NULL,freedom_name VARCHAR(255) DEFAULT 'Freedom Board',freedom_key VARCHAR(16) DEFAULT 'RALVARIARALVARIA',freedom_ip VARCHAR(255) DEFAULT '',freedom_port VARCHAR(255) DEFAULT '80',freedom_success VARCHAR(255) DEFAULT '2',freedom_response_type VARCHAR(40),freedom_relay_sense BOOLEAN DEFAULT 0 NOT NULL,freedom_debug BOOLEAN DEFAULT 0 NOT NULL,freedom_enqueue_requests BOOLEAN DEFAULT 1 NOT NULL, switch_to_muster BOOLEAN DEFAULT 0 NOT NULL, muster_mode BOOLEAN DEFAULT 0 NOT NULL, last_sync_version TEXT, last_synced_at TICKS,last_ip_address VARCHAR(255),id_scan_license TEXT,id_scan_mrz_license TEXT,timezone_info VARCHAR(40),daylight_savings BOOLEAN DEFAULT 0 NOT NULL,rfid_rssi INTEGER(11))")

        g_htTableVersions("rfid_readers") = 6
        ' wait_to_send_alert_ms is NOT NULL with a default of 45000, while rssi_threshold and
        ' tag_collection_interval_ms are nullable with no default.
        g_htTableCreateStatements.Add("rfid_readers", "(id INTEGER PRIMARY KEY, external_id VARCHAR(55), external_data VARCHAR(255), name VARCHAR(55),rfid_reader_type_id INTEGER,ip_address VARCHAR(55),port INTEGER,com_port INTEGER,connection_mode VARCHAR(55),number_of_antennas INTEGER,only_known_badges BOOLEAN DEFAULT 0 NOT NULL,convert_tag_scans_to_decimal BOOLEAN DEFAULT 0 NOT NULL,rssi_threshold INTEGER,single_tag_mode BOOLEAN DEFAULT 0 NOT NULL,tag_collection_interval_ms INTEGER,update_interval TICKS,update_time TICKS,enabled BOOLEAN DEFAULT 0 NOT NULL,wait_to_send_alert_ms INTEGER DEFAULT 45000 NOT NULL, other_settings TEXT,mac_address VARCHAR(255),auth_key VARCHAR(255),created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("reports") = 2
        ' name is NOT NULL with NOCASE collation. header_image is a BLOB column.
        g_htTableCreateStatements.Add("reports", "(id INTEGER PRIMARY KEY, name VARCHAR(255) NOT NULL COLLATE NOCASE, description TEXT, sqlquery TEXT, report_title VARCHAR(255), header_image BLOB, created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("server_logs") = 3
        ' acknowledged here is NOT NULL with a default of 1, so a log row inserted without it is
        ' stored as acknowledged. This is the reverse of messages and alarm_activities.
        g_htTableCreateStatements.Add("server_logs", "(id INTEGER PRIMARY KEY, source INTEGER,type INTEGER,created_at TICKS,updated_at TICKS,deleted_at TICKS,acknowledged BOOLEAN DEFAULT 1 NOT NULL,data TEXT)")

        g_htTableVersions("doors") = 8
        ' badge_id defaults to -1, and access_direction defaults to 1 NOT NULL. gps_radius is a
        ' nullable integer.
        g_htTableCreateStatements.Add("doors", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), updated_at TICKS, deleted_at TICKS, created_at TICKS, paired_external_data VARCHAR(255), name VARCHAR(255) COLLATE NOCASE,badge_id INTEGER(11) DEFAULT -1,access_direction BOOLEAN DEFAULT 1 NOT NULL,gps_location VARCHAR(255),gps_radius INTEGER(11),zone_1_id INTEGER(11),zone_2_id INTEGER(11),printer_id INTEGER(11),external_entry_reader_id INTEGER(11),external_exit_reader_id INTEGER(11))")

        g_htTableVersions("alerts") = 3
        ' acknowledged_flags is an integer defaulting to 0 rather than a boolean, so it can hold
        ' values other than 0 and 1.
        g_htTableCreateStatements.Add("alerts", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255),description TEXT,alert_source VARCHAR(255),alert_source_type INTEGER, acknowledged_flags INTEGER(11) DEFAULT 0,timestamp TICKS,created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("badge_printers") = 3
        ' serialized_printerinfo is plain TEXT, and the schema does not interpret it.
        g_htTableCreateStatements.Add("badge_printers", "(id INTEGER PRIMARY KEY, name VARCHAR(255) NOT NULL COLLATE NOCASE, description TEXT, serialized_printerinfo TEXT, created_at TICKS, updated_at TICKS, deleted_at TICKS)")

        g_htTableVersions("pending_authentications") = 1
        ' The primary key column is authentication_id rather than id, and it still aliases the
        ' rowid. client_id is BINARY(32) NOT NULL. Its length is not checked, and its NUMERIC
        ' affinity leaves bound blobs unchanged.
        g_htTableCreateStatements.Add("pending_authentications", "(authentication_id INTEGER PRIMARY KEY, client_id BINARY(32) NOT NULL,mnemonic VARCHAR(255) NOT NULL, is_authenticated BOOLEAN DEFAULT 0 NOT NULL )")

        g_htTableVersions("client_certificates") = 1
        ' revoked is NOT NULL with a default of 0. issue_date is the only time column in this
        ' table.
        g_htTableCreateStatements.Add("client_certificates", "(id INTEGER PRIMARY KEY, subject_name VARCHAR(255) NOT NULL,revoked BOOLEAN DEFAULT 0 NOT NULL,issue_date TICKS)")

        g_htTableVersions("alarm_activities") = 1
        ' user_id, reader_id, door_id and enter_exit default to -1, while source, description and
        ' gps_location default to an empty literal. acknowledged is NOT NULL with a default of 0.
        g_htTableCreateStatements.Add("alarm_activities", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), alarm_type INTEGER(11), acknowledged BOOLEAN DEFAULT 0 NOT NULL, source_type INTEGER(11), source VARCHAR(255) DEFAULT '', description TEXT DEFAULT '', user_id INTEGER(11) DEFAULT -1, reader_id INTEGER(11) DEFAULT -1, door_id INTEGER(11) DEFAULT -1, enter_exit INTEGER(11) DEFAULT -1, gps_location VARCHAR(255) DEFAULT '', timestamp TICKS, updated_at TICKS, created_at TICKS, deleted_at TICKS, full_text TEXT) ")

        g_htTableVersions("reader_locations") = 2
        g_htTableCreateStatements.Add("reader_locations", "(id INTEGER PRIMARY KEY, reader_id INTEGER(11),location_lat_lng TEXT, timestamp TICKS, created_at TICKS, updated_at TICKS, deleted_at TICKS) ")

        g_htTableVersions("maps") = 1
        ' DECIMAL(10,5) gives NUMERIC affinity, but SQLite enforces neither precision nor scale,
        ' so 1.234567 is stored as written rather than rounded. ba_image is LONGVARBINARY.
        g_htTableCreateStatements.Add("maps", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), name VARCHAR(255) DEFAULT '',description TEXT DEFAULT '',height DECIMAL(10,5) DEFAULT 0,width DECIMAL(10,5) DEFAULT 0,google_map_json TEXT DEFAULT '',reference_points TEXT DEFAULT '',clockwise_rotation_to_north_alignment VARCHAR(255) DEFAULT '',meters_per_pixel DECIMAL(10,5) DEFAULT 0,ba_image LONGVARBINARY,created_at TICKS,updated_at TICKS,deleted_at TICKS)")

        g_htTableVersions("user_access_count") = 1
        ' poly_table, poly_id and user_id default to -1, and count defaults to 0. A counter row
        ' inserted with only ids therefore starts at 0, and "count" is accepted as a column name
        ' here.
        g_htTableCreateStatements.Add("user_access_count", "(id INTEGER PRIMARY KEY, poly_table INTEGER(11) DEFAULT -1, poly_id INTEGER(11) DEFAULT -1, user_id INTEGER(11) DEFAULT -1, count INTEGER DEFAULT 0, last_timestamp TICKS, created_at TICKS, updated_at TICKS, deleted_at TICKS) ")

        g_htTableVersions("logins") = 1
        ' The CHECK accepts encryption_method values 0 and 1. Inserting 2 fails, while NULL
        ' passes, because a CHECK that evaluates to NULL is not treated as false. approved_by is
        ' NOT NULL with a default of -1.
        g_htTableCreateStatements.Add("logins", "(id INTEGER PRIMARY KEY, username VARCHAR(255),first_name VARCHAR(255) COLLATE NOCASE,last_name VARCHAR(255) COLLATE NOCASE,email VARCHAR(255) DEFAULT '',password VARCHAR(60),salt VARCHAR(40),encryption_method INTEGER CHECK (encryption_method IN (0,1)),role_id INTEGER, approved_by INTEGER DEFAULT -1 NOT NULL,user_added BOOLEAN DEFAULT 1 NOT NULL,user_id INTEGER,added_from VARCHAR(255) COLLATE NOCASE,is_revoked BOOLEAN DEFAULT 0 NOT NULL,is_denied BOOLEAN DEFAULT 0 NOT NULL,pw_creation_date TICKS,alerts_on_data_manager BOOLEAN DEFAULT 0 NOT NULL,alerts_on_muster BOOLEAN DEFAULT 0 NOT NULL,alerts_on_rfid BOOLEAN DEFAULT 0 NOT NULL,alerts_on_panic BOOLEAN DEFAULT 0 NOT NULL,created_at TICKS,updated_at TICKS,deleted_at TICKS) ")

        g_htTableVersions("user_profiles") = 2
        ' is_handheld_admin is NOT NULL, while can_login_handheld and is_default are nullable, and
        ' all three default to 0.
        g_htTableCreateStatements.Add("user_profiles", "(id INTEGER PRIMARY KEY, name VARCHAR(255) COLLATE NOCASE, can_login_handheld BOOLEAN DEFAULT 0, badge_layout_id INTEGER,is_default BOOLEAN DEFAULT 0, is_handheld_admin BOOLEAN DEFAULT 0 NOT NULL, updated_at TICKS,created_at TICKS,deleted_at TICKS) ")

        g_htTableVersions("users_vehicle_types") = 1
        ' users_vehicle_types links users and vehicle types by plain integers with no uniqueness
        ' on the pair.
        g_htTableCreateStatements.Add("users_vehicle_types", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), user_id INTEGER, vehicle_type_id INTEGER, updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("vehicles") = 2
        ' invalid is nullable VARCHAR here, whereas badges gives its invalid column a default.
        g_htTableCreateStatements.Add("vehicles", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), name VARCHAR(255), vehicle_type_id INTEGER, license_plate VARCHAR(255), tag_no VARCHAR(255), invalid VARCHAR(255), company_name VARCHAR(255), vehicle_id_number VARCHAR(255), updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("vehicle_types") = 1
        ' vehicle_types keeps only a name plus the shared external and timestamp columns.
        g_htTableCreateStatements.Add("vehicle_types", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), external_data VARCHAR(255), external_data_2 VARCHAR(255), name VARCHAR(255), updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        g_htTableVersions("validation_messages") = 1
        ' message_id sits between external_id and external_data, so an INSERT without a column
        ' list has to supply values in this declared order.
        g_htTableCreateStatements.Add("validation_messages", "(id INTEGER PRIMARY KEY, external_id VARCHAR(255), message_id VARCHAR(255), external_data VARCHAR(255), message VARCHAR(255), updated_at TICKS,deleted_at TICKS,created_at TICKS)")

        ' This call runs last, after the Clear at the top, so whatever it stores in the statement
        ' collection is not discarded by this method.
        AddXPTrackTables()

    End Sub
#End Region



End Module
