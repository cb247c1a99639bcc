/*
 * Public contract for one door group door: its IDs, a settable reader and time zone, an index and
 * an IsNew flag.
 */
using VelocityDoorGroups.Readers;
using VelocityDoorGroups.TimeZones;

using System;

namespace VelocityDoorGroups.Doors
{
    public interface IDoorGroupDoor
    {
        int DoorGroupDoorID { get; }
        int DoorGroupID { get; }
        IReader Reader { get; set; }
        ITimeZone TimeZone { get; set; }
        int Index { get; }
        bool IsNew { get; }
    }

}
