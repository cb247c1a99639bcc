// The command structures of the Mercury SCP host protocol that the command builders fill and no
// file holds, written from the builders: each carries the fields they set, in the order of the
// builders, and is sent to the panel service as it is (it is serializable).
namespace TelmeVan.Access.Common
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>Elevator access level specification of a panel (command 1501).</summary>
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_ELEV_ACCESS_LEVEL_SPEC
    {
        /// <summary>
        /// Sequential layout with Pack = 4 puts the three shorts at offsets 0, 2 and 4, so the
        /// struct marshals to 6 bytes with no padding.
        /// </summary>
        public short ScpNumber;
        public short MaxElevAccessLevels;
        public short MaxRelaysPerAcr;

        /// <summary>
        /// This is the only struct in the file that overrides ToString. The others print their type
        /// name when logged, because that is what ValueType.ToString returns.
        /// </summary>
        public override string ToString()
        {
            return string.Format("ScpNumber={0} MaxElevAccessLevels={1} MaxRelaysPerAcr={2}", ScpNumber, MaxElevAccessLevels, MaxRelaysPerAcr);
        }
    }

    /// <summary>The access exception list of a card: pairs of entries, up to 128 shorts.</summary>
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_CARD_ACCESS_EXCEPTION_LIST
    {
        /// <summary>
        /// With Pack = 4 this int sits at offset 0 and scpNumber at 4, followed by 2 padding bytes.
        /// cardNumber lands at 8, numberOfEntries at 16 and entryList at 18. The array runs 256
        /// bytes to offset 274, and the struct is rounded up to 276 bytes. Reordering fields shifts
        /// every later offset the receiver reads.
        /// </summary>
        public int lastModified;
        public short scpNumber;
        public long cardNumber;
        public short numberOfEntries;
        /// <summary>
        /// ByValArray inlines exactly 128 shorts (256 bytes) whatever numberOfEntries holds. When
        /// marshaled, an array whose length differs from SizeConst makes Marshal.StructureToPtr
        /// throw ArgumentException.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 128)]
        public short[] entryList;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_MONITORPOINT
    {
        /// <summary>
        /// Nine shorts at even offsets 0 to 16 give an 18-byte struct. The field order fixes those
        /// offsets.
        /// </summary>
        public short SCP_Number;
        public short MonitorPointNumber;
        public short ExitDelay;
        public short LogFunctionCode;
        public short EntryDelay;
        public short MonitorPointMode;
        public short LastModified;
        public short SIO_Number;
        public short InputPointNumber;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_RESET
    {
        public short SCP_Number;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_ATTACHSCP
    {
        public short ChannelID;
        public short SCPNumber;
        public short ToAltPort;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_TIMEZONE_STATUS_REQUEST
    {
        public short SCP_Number;
        public short First;
        public short Count;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_HOLIDAY
    {
        public short SCP_Number;
        public short Year;
        public short HolidayNumber;
        public short Month;
        public short Day;
        public short Extend;
        public short TypeMask;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_USE_LIMIT
    {
        public short SCPNumber;
        /// <summary>
        /// Pack = 4 caps the alignment of this long at 4, so it starts at offset 4 rather than 8,
        /// after 2 padding bytes. NewLimit follows at 12 and the struct is 16 bytes.
        /// </summary>
        public long CardNumber;
        public short NewLimit;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_USERTAG_STATUS_REQUEST
    {
        public short SCP_Number;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_TRANSACTION_LOG_STATUS_REQUEST
    {
        public short SCP_Number;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SIO_STATUS_REQUEST
    {
        public short SCP_Number;
        public short First;
        public short Count;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SIO_DRIVER_STATUS_REQUEST
    {
        public short SCP_Number;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SIMULATE_READ
    {
        public short SCPNumber;
        public short Command;
        public short ACRNumber;
        /// <summary>
        /// The three shorts end at 6, so 2 padding bytes put ElapsedTime at 8. FormatNumber is at
        /// 12 and, after 2 more padding bytes, FacilityCode is at 16. CardNumber takes 20 to 27 and
        /// IssueCode 28 to 31, a 32-byte struct.
        /// </summary>
        public int ElapsedTime;
        public short FormatNumber;
        public int FacilityCode;
        public long CardNumber;
        public int IssueCode;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SCP_REPORT_ID
    {
        public short SCP_Number;
        public short ReportId;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SCP_PASSWORD
    {
        public short SCP_Number;
        /// <summary>
        /// ByValTStr reserves a fixed buffer of 256 characters directly after the short, in ANSI
        /// width because the layout sets no CharSet. Marshaling keeps room for the terminating
        /// null, so a longer string is cut to fit.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
        public string Password;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SCP_OFFLINE_TIME
    {
        public short SCP_Number;
        public short OfflineTime;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SCPID_REQUEST
    {
        public short SCP_Number;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_READER
    {
        public short LastModified;
        public short SCP_Number;
        public short SIO_Number;
        public short ReaderNumber;
        public short CardDataFormatFlags;
        public short KeypadMode;
        public short LED_DriveMode;
        public short osdp_flags;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_POLLMODE
    {
        public short SCP_Number;
        public short DemandPollingMode;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_OUTPUT
    {
        public short LastModified;
        public short SCP_Number;
        public short SIO_Number;
        public short OutputNumber;
        public short RelayMode;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_OEM_CONFIG
    {
        public short SCPNumber;
        public short IOType;
        public short SIONumber;
        /// <summary>
        /// The three shorts fill offsets 0 to 5, so 2 padding bytes put OEMCode at 8 and
        /// AuthorizationCode at 12, giving 16 bytes.
        /// </summary>
        public int OEMCode;
        public uint AuthorizationCode;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_MONITOR_POINT_STATUS_REQUEST
    {
        public short SCP_Number;
        public short First;
        public short Count;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_MONITOR_POINT_GROUP_STATUS_REQUEST
    {
        public short SCP_Number;
        public short First;
        public short Count;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_MONITOR_POINT_GROUP
    {
        public short LastModified;
        public short SCP_Number;
        public short MonitorPointGroupNumber;
        public short MonitorPointCount;
        /// <summary>
        /// The list always marshals as 256 shorts (512 bytes) starting at offset 8, however many
        /// points the count field names. Its length must equal SizeConst.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 256)]
        public short[] MonitorPointList;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_INPUT
    {
        public short LastModified;
        public short SCP_Number;
        public short SIO_Number;
        public short InputNumber;
        public short InputConvTableNum;
        public short DebounceTime;
        public short HoldTime;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_CONTROL_POINT_STATUS_REQUEST
    {
        public short SCP_Number;
        public short First;
        public short Count;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_CONTROLPOINT
    {
        public short LastModified;
        public short SCP_Number;
        public short SIO_Number;
        public short ControlPointNumber;
        public short OutputPointNumber;
        public short DefaultPulseTime;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_ANTIPASSBACK_FREEPASS
    {
        public short SCP_Number;
        /// <summary>
        /// This has the same shape as MERC_CMD_USE_LIMIT: the short, 2 padding bytes, the long at
        /// offset 4 and the last short at 12, for 16 bytes.
        /// </summary>
        public long CardNumber;
        public short AntipassbackArea;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_ACR_STATUS_REQUEST
    {
        public short SCP_Number;
        public short First;
        public short Count;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SCP_DAYLIGHT
    {
        /// <summary>
        /// Thirteen shorts in a row put field n at offset 2n, so EndSecond ends the struct at 26
        /// bytes. Start and end fields must stay in this order.
        /// </summary>
        public short SCP_Number;
        public short StartYear;
        public short StartMonth;
        public short StartDay;
        public short StartHour;
        public short StartMinute;
        public short StartSecond;
        public short EndYear;
        public short EndMonth;
        public short EndDay;
        public short EndHour;
        public short EndMinute;
        public short EndSecond;
    }
}
