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
        private static ResourceManager _resourceManager;

        public static ResourceManager ResourceManager =>
            _resourceManager ?? (_resourceManager = new ResourceManager(Constant.AccessResFile, typeof(ResUI).Assembly));

        public static CultureInfo Culture { get; set; }

        public static string ColumnHeaderCommandName => ResourceManager.GetString("ColumnHeaderCommandName", Culture);
        public static string ColumnHeaderControllerName => ResourceManager.GetString("ColumnHeaderControllerName", Culture);
        public static string ColumnHeaderDateQueued => ResourceManager.GetString("ColumnHeaderDateQueued", Culture);
        public static string MessagePendingQueuedCommand => ResourceManager.GetString("MessagePendingQueuedCommand", Culture);
        public static string MessagePluginDevicesReportProblem => ResourceManager.GetString("MessagePluginDevicesReportProblem", Culture);
        public static string OfflinePluginDevices => ResourceManager.GetString("OfflinePluginDevices", Culture);
        public static string PluginDevice => ResourceManager.GetString("PluginDevice", Culture);
        public static string buttonOK => ResourceManager.GetString("buttonOK", Culture);
        public static string tabQueue => ResourceManager.GetString("tabQueue", Culture);
        public static string GroupHardwareSecurityAdd => ResourceManager.GetString("GroupHardwareSecurityAdd", Culture);
        public static string GroupHardwareSecurityDelete => ResourceManager.GetString("GroupHardwareSecurityDelete", Culture);
        public static string GroupHardwareSecurityView => ResourceManager.GetString("GroupHardwareSecurityView", Culture);
        public static string GroupHardwareSecurityViewActions => ResourceManager.GetString("GroupHardwareSecurityViewActions", Culture);
        public static string SecurityAllow => ResourceManager.GetString("SecurityAllow", Culture);
        public static string SecurityDeny => ResourceManager.GetString("SecurityDeny", Culture);
        public static string SecurityGroups => ResourceManager.GetString("SecurityGroups", Culture);
        public static string SecurityPermissions => ResourceManager.GetString("SecurityPermissions", Culture);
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

        public static Icon Connected => BlankIcon(16);
        public static Icon Critical => BlankIcon(16);
        public static Icon OfflineIcon => BlankIcon(16);
        public static Icon UnknownIcon => BlankIcon(16);
        public static Icon help_128_hot => BlankIcon(128);
        public static Icon world_128_hot => BlankIcon(128);

        /// <summary>A transparent icon of size x size pixels (an .ico with one 32-bit image).</summary>
        private static Icon BlankIcon(int size)
        {
            int pixels = size * size * 4, mask = ((size + 31) / 32) * 4 * size;
            using (var ms = new MemoryStream())
            using (var w = new BinaryWriter(ms))
            {
                w.Write((short)0); w.Write((short)1); w.Write((short)1);
                w.Write((byte)(size % 256)); w.Write((byte)(size % 256)); w.Write((byte)0); w.Write((byte)0);
                w.Write((short)1); w.Write((short)32); w.Write(40 + pixels + mask); w.Write(22);
                w.Write(40); w.Write(size); w.Write(size * 2); w.Write((short)1); w.Write((short)32);
                w.Write(0); w.Write(pixels + mask); w.Write(0); w.Write(0); w.Write(0); w.Write(0);
                w.Write(new byte[pixels]);
                for (int i = 0; i < mask; i++) w.Write((byte)0xFF);
                ms.Position = 0;
                return new Icon(ms);
            }
        }
    }
}
