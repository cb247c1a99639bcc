/*
 * Serves localized strings and placeholder icons to the access layer. One ResourceManager, built
 * on first use from the base name in Constant.AccessResFile and this assembly, backs every string
 * property. Each getter looks up a key spelled exactly as its own name, under Culture, on every
 * read, so a change to Culture shows in the next read. The icon properties use no resources: each
 * read calls BlankIcon, which writes a one-image .ico into memory and loads it, giving a fully
 * transparent 16- or 128-pixel icon.
 */
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Resources;

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// The access layer's string table (ResUI.resx, read by Constant too) and its status icons.
    /// The icons' images are not in the code base: each is a blank icon of its size.
    /// </summary>
    public static class ResUI
    {
        /// <summary>
        /// This stays null until ResourceManager is first read, and from then on it holds the one
        /// manager shared by every string property.
        /// </summary>
        private static ResourceManager _resourceManager;

        /// <summary>
        /// The manager is created lazily and reused afterwards. A wrong base name does not fail
        /// here: ResourceManager only looks for the resources on the first GetString, which then
        /// throws MissingManifestResourceException.
        /// </summary>
        public static ResourceManager ResourceManager =>
            _resourceManager ?? (_resourceManager = new ResourceManager(Constant.AccessResFile, typeof(ResUI).Assembly));

        /// <summary>
        /// This starts as null, which makes GetString use the thread's CurrentUICulture. A key
        /// missing from the chosen culture falls back through parent cultures to the neutral
        /// resources. Because the property is static, setting it affects every later read in the
        /// process.
        /// </summary>
        public static CultureInfo Culture { get; set; }

        /// <summary>
        /// Each string property repeats one pattern: the key passed to GetString is the exact
        /// property name. GetString returns null for a key found in no culture, so renaming a
        /// property or its resource entry alone yields null instead of a build or load error.
        /// </summary>
        public static string ColumnHeaderCommandName => ResourceManager.GetString("ColumnHeaderCommandName", Culture);
        public static string ColumnHeaderControllerName => ResourceManager.GetString("ColumnHeaderControllerName", Culture);
        public static string ColumnHeaderDateQueued => ResourceManager.GetString("ColumnHeaderDateQueued", Culture);
        public static string MessagePendingQueuedCommand => ResourceManager.GetString("MessagePendingQueuedCommand", Culture);
        public static string MessagePluginDevicesReportProblem => ResourceManager.GetString("MessagePluginDevicesReportProblem", Culture);
        public static string OfflinePluginDevices => ResourceManager.GetString("OfflinePluginDevices", Culture);
        public static string PluginDevice => ResourceManager.GetString("PluginDevice", Culture);
        /// <summary>
        /// Nothing is cached per string. Every read does a fresh lookup, so a caller that keeps the
        /// returned text will not see a later Culture change.
        /// </summary>
        public static string buttonOK => ResourceManager.GetString("buttonOK", Culture);
        public static string tabQueue => ResourceManager.GetString("tabQueue", Culture);
        /// <summary>
        /// Property names and keys must match character for character, including case.
        /// ResourceManager matches keys case-sensitively unless IgnoreCase is set, and nothing here
        /// sets it.
        /// </summary>
        public static string GroupHardwareSecurityAdd => ResourceManager.GetString("GroupHardwareSecurityAdd", Culture);
        public static string GroupHardwareSecurityDelete => ResourceManager.GetString("GroupHardwareSecurityDelete", Culture);
        public static string GroupHardwareSecurityView => ResourceManager.GetString("GroupHardwareSecurityView", Culture);
        public static string GroupHardwareSecurityViewActions => ResourceManager.GetString("GroupHardwareSecurityViewActions", Culture);
        public static string SecurityAllow => ResourceManager.GetString("SecurityAllow", Culture);
        public static string SecurityDeny => ResourceManager.GetString("SecurityDeny", Culture);
        public static string SecurityGroups => ResourceManager.GetString("SecurityGroups", Culture);
        public static string SecurityPermissions => ResourceManager.GetString("SecurityPermissions", Culture);
        /// <summary>
        /// These keys are read one at a time like the rest. Adding a new status means adding both a
        /// resource entry and a property spelled the same.
        /// </summary>
        public static string StatusAcrDisabled => ResourceManager.GetString("StatusAcrDisabled", Culture);
        public static string StatusAcrForcedOpen => ResourceManager.GetString("StatusAcrForcedOpen", Culture);
        public static string StatusAcrHeldOpen => ResourceManager.GetString("StatusAcrHeldOpen", Culture);
        public static string StatusAcrLocked => ResourceManager.GetString("StatusAcrLocked", Culture);
        public static string StatusAcrUnlocked => ResourceManager.GetString("StatusAcrUnlocked", Culture);
        public static string StatusActive => ResourceManager.GetString("StatusActive", Culture);
        public static string StatusAlarm => ResourceManager.GetString("StatusAlarm", Culture);
        public static string StatusDisconnected => ResourceManager.GetString("StatusDisconnected", Culture);
        public static string StatusFaultCondition => ResourceManager.GetString("StatusFaultCondition", Culture);
        public static string StatusForeignVoltage => ResourceManager.GetString("StatusForeignVoltage", Culture);
        public static string StatusInactive => ResourceManager.GetString("StatusInactive", Culture);
        public static string StatusMasked => ResourceManager.GetString("StatusMasked", Culture);
        public static string StatusMpgArmed => ResourceManager.GetString("StatusMpgArmed", Culture);
        public static string StatusMpgDisarmed => ResourceManager.GetString("StatusMpgDisarmed", Culture);
        public static string StatusNormal => ResourceManager.GetString("StatusNormal", Culture);
        public static string StatusOffline => ResourceManager.GetString("StatusOffline", Culture);
        public static string StatusOnline => ResourceManager.GetString("StatusOnline", Culture);
        public static string StatusOpen => ResourceManager.GetString("StatusOpen", Culture);
        public static string StatusSecure => ResourceManager.GetString("StatusSecure", Culture);
        public static string StatusShort => ResourceManager.GetString("StatusShort", Culture);
        public static string StatusTamperAlarm => ResourceManager.GetString("StatusTamperAlarm", Culture);
        public static string StatusTamperSecure => ResourceManager.GetString("StatusTamperSecure", Culture);
        public static string TextDescription => ResourceManager.GetString("TextDescription", Culture);
        /// <summary>
        /// Long keys work like short ones: the whole identifier is the key. An edit to the resource
        /// entry's name without the same edit here makes this getter return null.
        /// </summary>
        public static string A_change_in_your_Elevator_or_Rack_configuration_requires_a_reassignment_of_timezones___ASSIGNED_BY_FLOOR__or__ASSIGNED_BY_LATCH__must_be_used_on_the_Elevator_Rack_that_was_modified_ => ResourceManager.GetString("A_change_in_your_Elevator_or_Rack_configuration_requires_a_reassignment_of_timezones___ASSIGNED_BY_FLOOR__or__ASSIGNED_BY_LATCH__must_be_used_on_the_Elevator_Rack_that_was_modified_", Culture);
        public static string A_source_item_must_be_selected_to_create_a_trigger_ => ResourceManager.GetString("A_source_item_must_be_selected_to_create_a_trigger_", Culture);
        public static string A_time_zone_must_be_specified_to_create_a_trigger_ => ResourceManager.GetString("A_time_zone_must_be_specified_to_create_a_trigger_", Culture);
        public static string Access_Is_Denied => ResourceManager.GetString("Access_Is_Denied", Culture);
        public static string Add_access_is_denied_ => ResourceManager.GetString("Add_access_is_denied_", Culture);
        public static string Additionally__this_controller_has_an_onboard_I_O_board_attached_to_it___It_must_be_deleted_to_save_the_controller_changes_ => ResourceManager.GetString("Additionally__this_controller_has_an_onboard_I_O_board_attached_to_it___It_must_be_deleted_to_save_the_controller_changes_", Culture);
        public static string All_of_your_rack_licenses_have_been_used__Please_contact_your_authorized_TelmeVan_reseller_to_add_additional_licenses_ => ResourceManager.GetString("All_of_your_rack_licenses_have_been_used__Please_contact_your_authorized_TelmeVan_reseller_to_add_additional_licenses_", Culture);
        public static string An_alarm_transaction_will_be_generated_in_two_scenarios_ => ResourceManager.GetString("An_alarm_transaction_will_be_generated_in_two_scenarios_", Culture);
        public static string Assign_All => ResourceManager.GetString("Assign_All", Culture);
        public static string At_least_one_Door__Elevator__or_Rack_you_have_included_no_longer_exists_in_the_system_ => ResourceManager.GetString("At_least_one_Door__Elevator__or_Rack_you_have_included_no_longer_exists_in_the_system_", Culture);
        public static string At_least_one_Time_Zone_you_have_assigned_no_longer_exists_in_the_system_ => ResourceManager.GetString("At_least_one_Time_Zone_you_have_assigned_no_longer_exists_in_the_system_", Culture);
        public static string AuxLock => ResourceManager.GetString("AuxLock", Culture);
        public static string AuxMomentaryUnlock => ResourceManager.GetString("AuxMomentaryUnlock", Culture);
        public static string AuxUnlock => ResourceManager.GetString("AuxUnlock", Culture);
        public static string Back_Door_Forced => ResourceManager.GetString("Back_Door_Forced", Culture);
        public static string Back_Door_Left_Open => ResourceManager.GetString("Back_Door_Left_Open", Culture);
        public static string Back_Door_Open => ResourceManager.GetString("Back_Door_Open", Culture);
        public static string Back_Door_Unlocked => ResourceManager.GetString("Back_Door_Unlocked", Culture);
        public static string Back_Key_Used => ResourceManager.GetString("Back_Key_Used", Culture);
        public static string Back_Latch_Open => ResourceManager.GetString("Back_Latch_Open", Culture);
        public static string Back_Swinghandle_Left_Open => ResourceManager.GetString("Back_Swinghandle_Left_Open", Culture);
        public static string Changes_have_been_made_requiring_a_download_of_specific_controllers_ => ResourceManager.GetString("Changes_have_been_made_requiring_a_download_of_specific_controllers_", Culture);
        public static string Clear_All => ResourceManager.GetString("Clear_All", Culture);
        public static string CommPort => ResourceManager.GetString("CommPort", Culture);
        public static string CommString => ResourceManager.GetString("CommString", Culture);
        public static string Command_failed_on_the_following_floors => ResourceManager.GetString("Command_failed_on_the_following_floors", Culture);
        public static string Command_succeeded_on_the_following_floors => ResourceManager.GetString("Command_succeeded_on_the_following_floors", Culture);
        /// <summary>
        /// The returned text is handed back as stored. Nothing in this class fills in or checks any
        /// placeholders the text may contain.
        /// </summary>
        public static string Configuration_Invalid_for_Controller__0____Configuration_would_require__1__Access_Groups__Maximum_is__2_ => ResourceManager.GetString("Configuration_Invalid_for_Controller__0____Configuration_would_require__1__Access_Groups__Maximum_is__2_", Culture);
        public static string Create => ResourceManager.GetString("Create", Culture);
        public static string Current_license_version_does_not_support_Rack_Armor => ResourceManager.GetString("Current_license_version_does_not_support_Rack_Armor", Culture);
        public static string CustomContextMenuBuilder_ConfigureNdeDoorContextMenu_Dog => ResourceManager.GetString("CustomContextMenuBuilder_ConfigureNdeDoorContextMenu_Dog", Culture);
        public static string CustomContextMenuBuilder_ConfigureNdeDoorContextMenu_Undog => ResourceManager.GetString("CustomContextMenuBuilder_ConfigureNdeDoorContextMenu_Undog", Culture);
        public static string Delete => ResourceManager.GetString("Delete", Culture);
        public static string Delete_access_is_denied_ => ResourceManager.GetString("Delete_access_is_denied_", Culture);
        public static string Delete_all_Sydero_IO => ResourceManager.GetString("Delete_all_Sydero_IO", Culture);
        public static string Delete_all_Sydero_IO_and_the_integrated_I_O_board_ => ResourceManager.GetString("Delete_all_Sydero_IO_and_the_integrated_I_O_board_", Culture);
        public static string Delete_all_access_is_denied_ => ResourceManager.GetString("Delete_all_access_is_denied_", Culture);
        public static string Delete_all_access_is_denied__Insufficient_permission_to_view_or_delete_one_or_more_child_items => ResourceManager.GetString("Delete_all_access_is_denied__Insufficient_permission_to_view_or_delete_one_or_more_child_items", Culture);
        public static string Description_for_ => ResourceManager.GetString("Description_for_", Culture);
        public static string Disabling_downstream_communication_removes_the_ability_to_add_downstream_boards_ => ResourceManager.GetString("Disabling_downstream_communication_removes_the_ability_to_add_downstream_boards_", Culture);
        public static string Disabling_downstream_communication_removes_the_ability_to_add_downstream_boards___Continue_ => ResourceManager.GetString("Disabling_downstream_communication_removes_the_ability_to_add_downstream_boards___Continue_", Culture);
        public static string Download_Controller => ResourceManager.GetString("Download_Controller", Culture);
        public static string Download_Required => ResourceManager.GetString("Download_Required", Culture);
        public static string Edit => ResourceManager.GetString("Edit", Culture);
        public static string Edit_access_is_denied_ => ResourceManager.GetString("Edit_access_is_denied_", Culture);
        public static string Error => ResourceManager.GetString("Error", Culture);
        public static string Firmware_Error => ResourceManager.GetString("Firmware_Error", Culture);
        public static string Floor => ResourceManager.GetString("Floor", Culture);
        public static string Front_Door_Forced => ResourceManager.GetString("Front_Door_Forced", Culture);
        public static string Front_Door_Left_Open => ResourceManager.GetString("Front_Door_Left_Open", Culture);
        public static string Front_Door_Open => ResourceManager.GetString("Front_Door_Open", Culture);
        public static string Front_Door_Unlocked => ResourceManager.GetString("Front_Door_Unlocked", Culture);
        public static string Front_Key_Used => ResourceManager.GetString("Front_Key_Used", Culture);
        public static string Front_Latch_Open => ResourceManager.GetString("Front_Latch_Open", Culture);
        public static string Front_Swinghandle_Left_Open => ResourceManager.GetString("Front_Swinghandle_Left_Open", Culture);
        public static string IP => ResourceManager.GetString("IP", Culture);
        public static string Invalid_Selection => ResourceManager.GetString("Invalid_Selection", Culture);
        public static string Latch_Name => ResourceManager.GetString("Latch_Name", Culture);
        public static string Latch_Number => ResourceManager.GetString("Latch_Number", Culture);
        public static string Left_Panel_Removed => ResourceManager.GetString("Left_Panel_Removed", Culture);
        public static string License_Error => ResourceManager.GetString("License_Error", Culture);
        public static string License_Warning => ResourceManager.GetString("License_Warning", Culture);
        public static string Offline => ResourceManager.GetString("Offline", Culture);
        public static string Overwrite_Default_Devices => ResourceManager.GetString("Overwrite_Default_Devices", Culture);
        public static string Permission_Error => ResourceManager.GetString("Permission_Error", Culture);
        public static string Please_enter_a_name_ => ResourceManager.GetString("Please_enter_a_name_", Culture);
        public static string Please_select_a_point_ => ResourceManager.GetString("Please_select_a_point_", Culture);
        public static string Plugin_Device_is_unavailable => ResourceManager.GetString("Plugin_Device_is_unavailable", Culture);
        public static string Rack_Latch_Time_Zone_Assignment => ResourceManager.GetString("Rack_Latch_Time_Zone_Assignment", Culture);
        public static string Remove => ResourceManager.GetString("Remove", Culture);
        public static string Remove_Door_s__Elevator_s__From_All_Groups => ResourceManager.GetString("Remove_Door_s__Elevator_s__From_All_Groups", Culture);
        public static string Resident => ResourceManager.GetString("Resident", Culture);
        public static string Right_Panel_Removed => ResourceManager.GetString("Right_Panel_Removed", Culture);
        public static string Saving_will_overwrite_default_devices_for_the_following_points___ => ResourceManager.GetString("Saving_will_overwrite_default_devices_for_the_following_points___", Culture);
        public static string Select_the_correct_time_zone_for_each_latch_ => ResourceManager.GetString("Select_the_correct_time_zone_for_each_latch_", Culture);
        public static string Services_are_unavailable___Please_establish_services_and_retry_ => ResourceManager.GetString("Services_are_unavailable___Please_establish_services_and_retry_", Culture);
        /// <summary>
        /// These two keys differ only by their trailing digit, so a typo in either name silently
        /// reads the other entry or none.
        /// </summary>
        public static string Status_1 => ResourceManager.GetString("Status_1", Culture);
        public static string Status_2 => ResourceManager.GetString("Status_2", Culture);
        public static string TCPIPPort => ResourceManager.GetString("TCPIPPort", Culture);
        public static string The_Reader_1_port_on_the_onboard_IO_will_be_disabled_in_order_to_enable_downstream_communication_Continue_ => ResourceManager.GetString("The_Reader_1_port_on_the_onboard_IO_will_be_disabled_in_order_to_enable_downstream_communication_Continue_", Culture);
        public static string The_Reader_1_port_on_the_onboard_IO_will_be_disabled_in_order_to_enable_downstream_communication_This_will_disable_ => ResourceManager.GetString("The_Reader_1_port_on_the_onboard_IO_will_be_disabled_in_order_to_enable_downstream_communication_This_will_disable_", Culture);
        public static string The_configuration_is_invalid_ => ResourceManager.GetString("The_configuration_is_invalid_", Culture);
        public static string The_keypad_digits_must_all_be_numeric_ => ResourceManager.GetString("The_keypad_digits_must_all_be_numeric_", Culture);
        public static string The_services_have_been_disconnected___Please_establish_connectivity_and_retry___Form_will_close_ => ResourceManager.GetString("The_services_have_been_disconnected___Please_establish_connectivity_and_retry___Form_will_close_", Culture);
        public static string There_are_too_many_triggers_associated_with_the_specified_controller___This_trigger_will_require_host_communication__0__0_Do_you_still_want_to_create_this_trigger_ => ResourceManager.GetString("There_are_too_many_triggers_associated_with_the_specified_controller___This_trigger_will_require_host_communication__0__0_Do_you_still_want_to_create_this_trigger_", Culture);
        public static string This_controller_has_Sydero_IO_attached_to_it__It_must_be_deleted_to_save_the_controller_changes_ => ResourceManager.GetString("This_controller_has_Sydero_IO_attached_to_it__It_must_be_deleted_to_save_the_controller_changes_", Culture);
        public static string This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_ => ResourceManager.GetString("This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_", Culture);
        public static string Time_Zone => ResourceManager.GetString("Time_Zone", Culture);
        public static string Time_Zone__Right_Click_to_Create_or_Edit_ => ResourceManager.GetString("Time_Zone__Right_Click_to_Create_or_Edit_", Culture);
        public static string Top_Panel_Removed => ResourceManager.GetString("Top_Panel_Removed", Culture);
        public static string Trigger_Wizard => ResourceManager.GetString("Trigger_Wizard", Culture);
        public static string Unexpected_exception_occurred_during_refreshing_ => ResourceManager.GetString("Unexpected_exception_occurred_during_refreshing_", Culture);
        public static string Validation_Error => ResourceManager.GetString("Validation_Error", Culture);
        public static string View_access_is_denied_ => ResourceManager.GetString("View_access_is_denied_", Culture);
        public static string WARNING_ => ResourceManager.GetString("WARNING_", Culture);
        public static string Warning => ResourceManager.GetString("Warning", Culture);
        public static string You_do_not_have_permission_to_view_one_or_more_points_on_this_rack_ => ResourceManager.GetString("You_do_not_have_permission_to_view_one_or_more_points_on_this_rack_", Culture);
        /// <summary>
        /// Keys may begin with an underscore because the property must be a valid identifier and
        /// the key has to match it.
        /// </summary>
        public static string _0__Ralvaria_Reader__1_ => ResourceManager.GetString("_0__Ralvaria_Reader__1_", Culture);
        public static string _2_Min => ResourceManager.GetString("_2_Min", Culture);
        public static string _30_Sec => ResourceManager.GetString("_30_Sec", Culture);
        public static string _3_Min => ResourceManager.GetString("_3_Min", Culture);
        public static string _4_Min => ResourceManager.GetString("_4_Min", Culture);
        public static string _5_Sec => ResourceManager.GetString("_5_Sec", Culture);
        public static string _Back_Door => ResourceManager.GetString("_Back_Door", Culture);
        public static string _Click_to_add_a_rack_on_the_left_ => ResourceManager.GetString("_Click_to_add_a_rack_on_the_left_", Culture);
        public static string _Click_to_add_a_rack_on_the_right_ => ResourceManager.GetString("_Click_to_add_a_rack_on_the_right_", Culture);
        public static string _Front_Door => ResourceManager.GetString("_Front_Door", Culture);
        public static string _IP___Port_ => ResourceManager.GetString("_IP___Port_", Culture);
        public static string _Lock => ResourceManager.GetString("_Lock", Culture);
        public static string _Momentary_Unlock => ResourceManager.GetString("_Momentary_Unlock", Culture);
        public static string _Pulse__Custom_ => ResourceManager.GetString("_Pulse__Custom_", Culture);
        public static string _Pulse__Default_ => ResourceManager.GetString("_Pulse__Default_", Culture);
        public static string _Return_To_Normal => ResourceManager.GetString("_Return_To_Normal", Culture);
        public static string _Turn_Off => ResourceManager.GetString("_Turn_Off", Culture);
        public static string _Turn_On => ResourceManager.GetString("_Turn_On", Culture);
        public static string _Unlock => ResourceManager.GetString("_Unlock", Culture);
        public static string ___Back_Latch => ResourceManager.GetString("___Back_Latch", Culture);
        public static string ___Front_Latch => ResourceManager.GetString("___Front_Latch", Culture);
        public static string ___Left_Link => ResourceManager.GetString("___Left_Link", Culture);
        public static string ___Right_Link => ResourceManager.GetString("___Right_Link", Culture);
        /// <summary>
        /// This is the last string property and follows the same lookup as the rest. It is read on
        /// every access with Culture.
        /// </summary>
        public static string bmp_files____bmp____bmp_emf_files____emf____emf_gif_files____gif____gif_jpeg_files____jpg____jpg_png_files____png____png_tiff_files____tif____tif_wmf_files____wmf____wmf => ResourceManager.GetString("bmp_files____bmp____bmp_emf_files____emf____emf_gif_files____gif____gif_jpeg_files____jpg____jpg_png_files____png____png_tiff_files____tif____tif_wmf_files____wmf____wmf", Culture);

        /// <summary>
        /// Each read builds a new Icon through BlankIcon, and nothing is stored. Two reads give two
        /// separate objects, and the four 16-pixel properties return icons with identical content.
        /// </summary>
        public static Icon Connected => BlankIcon(16);
        public static Icon Critical => BlankIcon(16);
        public static Icon OfflineIcon => BlankIcon(16);
        public static Icon UnknownIcon => BlankIcon(16);
        /// <summary>
        /// These two 128-pixel properties go through the same path at size 128, giving a
        /// 67,646-byte icon file per read.
        /// </summary>
        public static Icon help_128_hot => BlankIcon(128);
        public static Icon world_128_hot => BlankIcon(128);

        /// <summary>A transparent icon of size x size pixels (an .ico with one 32-bit image).</summary>
        private static Icon BlankIcon(int size)
        {
            // The 32-bit color data takes size × size × 4 bytes. The AND mask holds one bit per
            // pixel, with each row padded to a 4-byte boundary. For size 16 that is 1024 pixel
            // bytes and 4 × 16 = 64 mask bytes. For size 128 it is 65,536 pixel bytes and 16 × 128
            // = 2048 mask bytes.
            int pixels = size * size * 4, mask = ((size + 31) / 32) * 4 * size;
            // The writer fills the stream in the order of the .ico format: a 6-byte directory
            // header, one 16-byte entry, a 40-byte bitmap header, then the color data and mask.
            using (var ms = new MemoryStream())
            using (var w = new BinaryWriter(ms))
            {
                // This is the directory header: a reserved 0, type 1 for an icon (2 would mean a
                // cursor), and an image count of 1. The count must match the single entry written
                // next.
                w.Write((short)0); w.Write((short)1); w.Write((short)1);
                // The entry starts with width and height as single bytes. Size 256 would wrap to
                // 0, which the format reads as 256, while 16 and 128 are written unchanged. Colour
                // count 0 (no palette) and a reserved 0 follow.
                w.Write((byte)(size % 256)); w.Write((byte)(size % 256)); w.Write((byte)0); w.Write((byte)0);
                // After 1 plane and 32 bits per pixel comes the image's byte count, 40 + pixels +
                // mask, which is 1128 for size 16. Then comes its offset, 22, which is the 6-byte
                // header plus one 16-byte entry, so the bitmap begins right after the entry.
                w.Write((short)1); w.Write((short)32); w.Write(40 + pixels + mask); w.Write(22);
                // This bitmap header gives its own size (40), then the width and a doubled height.
                // An icon's bitmap counts its color rows and mask rows together, so writing only
                // size would make the image read as half its height.
                w.Write(40); w.Write(size); w.Write(size * 2); w.Write((short)1); w.Write((short)32);
                // These fields are compression 0 (uncompressed), the image size of pixels + mask,
                // and zero for both resolutions and both palette counts. Together with the line
                // above they fill the 40 bytes the header declares.
                w.Write(0); w.Write(pixels + mask); w.Write(0); w.Write(0); w.Write(0); w.Write(0);
                // All-zero 32-bit pixels have alpha 0, so every color pixel is transparent.
                w.Write(new byte[pixels]);
                // Every mask bit set to 1 marks each pixel as transparent for renderers that use
                // the mask instead of alpha. Both paths therefore agree the icon is blank.
                for (int i = 0; i < mask; i++) w.Write((byte)0xFF);
                // The writer leaves the position at the end of the data. Rewinding lets Icon read
                // the file from its first byte rather than finding nothing left to read.
                ms.Position = 0;
                // Icon parses the stream while it is being constructed. The using blocks then
                // dispose the writer and the stream once this return has evaluated.
                return new Icon(ms);
            }
        }
    }
}
