/*
 * Lays out a time zone command as a fixed 84-byte structure for interop marshaling.
 */
using System;
using System.Runtime.InteropServices;

namespace TelmeVan.Access.Common
{
    // Time Zone Related structures
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4, Size = 84)]
    public struct MERC_CMD_TIMEZONE
    {
        public int LastModified;
        public short SCP_Number;
        public short TimeZoneNumber;
        public short Mode;
        public short ValidIntervals;
        /// <summary>
        /// Header fields take 12 bytes (4 + 4×2), so these 72 bytes fill the declared 84.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 72)]
        public byte[] Intervals;
    }
}
