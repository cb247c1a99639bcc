/*
 * Access area and access level command structs with sequential layout and Pack 4, so their
 * marshalled bytes follow field order.
 */
namespace TelmeVan.Access.Common;

using System;
using System.Runtime.InteropServices;

[Serializable]
[StructLayout(LayoutKind.Sequential, Pack = 4)]
public struct MERC_CMD_ACCESS_AREA_CONFIG
{
    public int LastModified;            // Timestamp
    public short ScpNumber;
    public short AreaNumber;            // the occupancy area number
    public short MultiOccupancy;
    public short AccessControl;
    public short OccControl;
    public int OccSet;
    public int OccMax;
    public int OccUp;
    public int OccDown;
    public int OccSetSpecialUser;
    public Int64 Custodian;
    public short ApprovalRequestIndicatorRelaySio;
    public short ApprovalRequestIndicatorRelayNumber;
    public short ApprovalRequestIndicatorRelayWaitTime;
    public short Flags;
}

[Serializable]
[StructLayout(LayoutKind.Sequential, Pack = 4)]
public struct MERC_CMD_ACCESS_AREA_STATUS_REQUEST
{
    public short SCP_Number;
    public short First;
    public short Count;
}

[Serializable]
[StructLayout(LayoutKind.Sequential, Pack = 4)]
public struct MERC_CMD_ACCESS_LEVEL_CONFIGURATION
{
    private const int MAX_ACR_PER_SCP = 64;
    public int LastModified;
    public short scp_number;
    public short alvl_number;

    /// <summary>
    /// The array marshals inline as exactly 64 shorts. An array of any other length makes
    /// marshalling throw ArgumentException.
    /// </summary>
    [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_ACR_PER_SCP)]
    public short[] tz;
}
