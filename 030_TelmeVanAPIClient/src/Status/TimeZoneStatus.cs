namespace TelmeVan.APIClient.Status;

using System.Collections.Generic;

/// <summary>
/// Time zone status from two ordered short values: the active state and the day time zone number.
/// </summary>
public sealed class TimeZoneStatus : StatusBase
{
    public bool IsActive
    {
        get;
        private set;
    }

    public short DayTimeZone
    {
        get;
        private set;
    }

    internal TimeZoneStatus(short id, short namespaceId, List<short> statusList)
        : base(id, namespaceId)
    {
        this.IsActive = statusList[0] != 0;
        this.DayTimeZone = statusList[1];
    }
}
