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
    internal static class ResUI
    {
        private static ResourceManager _resourceManager;

        internal static ResourceManager ResourceManager =>
            _resourceManager ?? (_resourceManager = new ResourceManager(Constant.AccessResFile, typeof(ResUI).Assembly));

        internal static CultureInfo Culture { get; set; }

        internal static string GroupHardwareSecurityAdd => ResourceManager.GetString("GroupHardwareSecurityAdd", Culture);
        internal static string GroupHardwareSecurityDelete => ResourceManager.GetString("GroupHardwareSecurityDelete", Culture);
        internal static string GroupHardwareSecurityView => ResourceManager.GetString("GroupHardwareSecurityView", Culture);
        internal static string GroupHardwareSecurityViewActions => ResourceManager.GetString("GroupHardwareSecurityViewActions", Culture);
        internal static string SecurityAllow => ResourceManager.GetString("SecurityAllow", Culture);
        internal static string SecurityDeny => ResourceManager.GetString("SecurityDeny", Culture);
        internal static string SecurityGroups => ResourceManager.GetString("SecurityGroups", Culture);
        internal static string SecurityPermissions => ResourceManager.GetString("SecurityPermissions", Culture);
        internal static string StatusAcrDisabled => ResourceManager.GetString("StatusAcrDisabled", Culture);
        internal static string StatusAcrForcedOpen => ResourceManager.GetString("StatusAcrForcedOpen", Culture);
        internal static string StatusAcrHeldOpen => ResourceManager.GetString("StatusAcrHeldOpen", Culture);
        internal static string StatusAcrLocked => ResourceManager.GetString("StatusAcrLocked", Culture);
        internal static string StatusAcrUnlocked => ResourceManager.GetString("StatusAcrUnlocked", Culture);
        internal static string StatusActive => ResourceManager.GetString("StatusActive", Culture);
        internal static string StatusAlarm => ResourceManager.GetString("StatusAlarm", Culture);
        internal static string StatusDisconnected => ResourceManager.GetString("StatusDisconnected", Culture);
        internal static string StatusFaultCondition => ResourceManager.GetString("StatusFaultCondition", Culture);
        internal static string StatusForeignVoltage => ResourceManager.GetString("StatusForeignVoltage", Culture);
        internal static string StatusInactive => ResourceManager.GetString("StatusInactive", Culture);
        internal static string StatusMasked => ResourceManager.GetString("StatusMasked", Culture);
        internal static string StatusMpgArmed => ResourceManager.GetString("StatusMpgArmed", Culture);
        internal static string StatusMpgDisarmed => ResourceManager.GetString("StatusMpgDisarmed", Culture);
        internal static string StatusNormal => ResourceManager.GetString("StatusNormal", Culture);
        internal static string StatusOffline => ResourceManager.GetString("StatusOffline", Culture);
        internal static string StatusOnline => ResourceManager.GetString("StatusOnline", Culture);
        internal static string StatusOpen => ResourceManager.GetString("StatusOpen", Culture);
        internal static string StatusSecure => ResourceManager.GetString("StatusSecure", Culture);
        internal static string StatusShort => ResourceManager.GetString("StatusShort", Culture);
        internal static string StatusTamperAlarm => ResourceManager.GetString("StatusTamperAlarm", Culture);
        internal static string StatusTamperSecure => ResourceManager.GetString("StatusTamperSecure", Culture);
        internal static string TextDescription => ResourceManager.GetString("TextDescription", Culture);

        internal static Icon Connected => BlankIcon(16);
        internal static Icon Critical => BlankIcon(16);
        internal static Icon OfflineIcon => BlankIcon(16);
        internal static Icon UnknownIcon => BlankIcon(16);
        internal static Icon help_128_hot => BlankIcon(128);
        internal static Icon world_128_hot => BlankIcon(128);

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
