/*
 * Turns an access area's raw status into named values. Three integers are read by position from
 * the attribute list, and four booleans are derived from the bit map. All of it happens in the
 * constructor, after which callers can only read the object.
 */
namespace TelmeVan.APIClient.Status;

using System;
using System.Collections.Generic;

public sealed class AccessAreaStatus : StatusBase
{
    public int StandardOccupancyCount
    {
        get;
        private set;
    }

    public int SpecialOccupancyCount
    {
        get;
        private set;
    }

    public int ControllerId
    {
        get;
        private set;
    }

    public bool MultiOccupancyModeNotEnabled
    {
        get;
        private set;
    }

    public bool IsAreaEnabled
    {
        get;
        private set;
    }

    public bool IsMultiOccupancyRequiredByArea
    {
        get;
        private set;
    }

    public bool AreaIsNotConfigured
    {
        get;
        private set;
    }

    /// <summary>
    /// intStatusAttributes must hold at least three entries, in the order standard count, special
    /// count, controller id; a shorter list throws ArgumentOutOfRangeException.
    /// </summary>
    internal AccessAreaStatus(short id, short namespaceId, List<int> intStatusAttributes, short statusMap)
        : base(id, namespaceId)
    {
        this.StandardOccupancyCount = intStatusAttributes[0];
        this.SpecialOccupancyCount = intStatusAttributes[1];
        this.ControllerId = intStatusAttributes[2];

        // Compares the whole map as a number instead of testing one bit, so this is true only when
        // statusMap is below 2; for example 1 gives true and 3 gives false.
        this.MultiOccupancyModeNotEnabled = Convert.ToInt32(statusMap) < Convert.ToInt32(AreaStatusFlag.RequireMultiOccupancy);
        // Each bit test masks one flag and compares the result with that flag; for statusMap
        // 0x0081 the area is enabled and not configured, and multi-occupancy is not required.
        this.IsAreaEnabled = (Convert.ToInt32(AreaStatusFlag.Enabled) & statusMap) == Convert.ToInt32(AreaStatusFlag.Enabled);
        this.IsMultiOccupancyRequiredByArea = (Convert.ToInt32(AreaStatusFlag.RequireMultiOccupancy) & statusMap) == Convert.ToInt32(AreaStatusFlag.RequireMultiOccupancy);
        this.AreaIsNotConfigured = (Convert.ToInt32(AreaStatusFlag.NotConfigured) & statusMap) == Convert.ToInt32(AreaStatusFlag.NotConfigured);
    }

    [Flags]
    private enum AreaStatusFlag
    {
        MultiOccupancyNotEnabled    =   0x0000,
        Enabled                     =   0x0001,
        RequireMultiOccupancy       =   0x0002,
        NotConfigured               =   0x0080
    }
}
