using System;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The standard daylight saving dates the DST dialog offers for a year and location, as the
    /// controller download computes them (DateTimeHelper.GetDaylightSavingsTimes). The DST_Location
    /// table names a location and holds no zone this code reads, so the dates are those of the
    /// machine's zone, the zone the download falls back to.
    /// </summary>
    public static class DaylightSavingsTime
    {
        public static DateTime GetStartDate(int year, int locationId)
        {
            return DateTimeHelper.GetDaylightSavingsTimes(year).Start;
        }

        public static DateTime GetEndDate(int year, int locationId)
        {
            return DateTimeHelper.GetDaylightSavingsTimes(year).End;
        }
    }
}
