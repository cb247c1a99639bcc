/*
 * Unpacks a count-prefixed list of point numbers into active monitor, held-open and forced-open
 * lists. A single cursor reads the three sections in order. The counts are kept as internal
 * properties beside the public lists.
 */
namespace TelmeVan.APIClient.Status;

using System.Collections.Generic;

public sealed class MonitorPointGroupStatus : StatusBase
{
    internal short NumberActiveMonitorPoints
    {
        get;
        private set;
    }

    internal short NumberActiveDoorHeldOpenPoints
    {
        get;
        private set;
    }

    internal short NumberActiveDoorForcedOpenPoints
    {
        get;
        private set;
    }

    public List<short> ActiveMonitorPointList
    {
        get;
        private set;
    }

    public List<short> ActiveDoorHeldOpenPointList
    {
        get;
        private set;
    }

    public List<short> ActiveDoorForcedOpenPointList
    {
        get;
        private set;
    }

    /// <summary>
    /// The layout is [count, ids..., count, ids..., count, ids...]; for [1, 4, 2, 8, 9, 0] the
    /// lists become {4}, {8, 9} and empty. A count of zero or below adds nothing, and a list
    /// shorter than its counts require throws ArgumentOutOfRangeException.
    /// </summary>
    internal MonitorPointGroupStatus(short id, short namespaceId, List<short> shortListAttributes)
        : base(id, namespaceId)
    {
        this.ActiveMonitorPointList = new List<short>();
        this.ActiveDoorHeldOpenPointList = new List<short>();
        this.ActiveDoorForcedOpenPointList = new List<short>();

        var statusIndex = 0;

        this.NumberActiveMonitorPoints = shortListAttributes[0];

        for (var i = 0; i < this.NumberActiveMonitorPoints; i++)
        {
            statusIndex++;
            this.ActiveMonitorPointList.Add(shortListAttributes[statusIndex]);
        }

        // The cursor sits on the last id read, so one more step reaches the next count.
        statusIndex++;
        this.NumberActiveDoorHeldOpenPoints = shortListAttributes[statusIndex];

        for (var i = 0; i < this.NumberActiveDoorHeldOpenPoints; i++)
        {
            statusIndex++;
            this.ActiveDoorHeldOpenPointList.Add(shortListAttributes[statusIndex]);
        }

        statusIndex++;
        this.NumberActiveDoorForcedOpenPoints = shortListAttributes[statusIndex];

        for (var i = 0; i < this.NumberActiveDoorForcedOpenPoints; i++)
        {
            statusIndex++;
            this.ActiveDoorForcedOpenPointList.Add(shortListAttributes[statusIndex]);
        }
    }
}
