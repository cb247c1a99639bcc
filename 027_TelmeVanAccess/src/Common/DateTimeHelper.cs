/*
 * Computes a time zone's daylight saving start and end for a given year. It picks the adjustment
 * rule that covers the year, turns floating transition rules such as "second Sunday of March" into
 * a fixed day of the month, and builds local dates from them.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace TelmeVan.Access.Common
{
    public static class DateTimeHelper
    {
        /// <summary>
        /// Throws if the zone has no daylight saving time or if the year is outside the calendar's
        /// supported range. The returned dates carry no time zone kind.
        /// </summary>
        public static DaylightTime GetDaylightSavingsTimes(int year, TimeZoneInfo timeZoneInfo = null, CultureInfo cultureInfo = null)
        {
            timeZoneInfo = timeZoneInfo ?? TimeZoneInfo.Local;
            if (!timeZoneInfo.SupportsDaylightSavingTime)
            {
                throw new ArgumentException(string.Format("The timezone {0} does not support daylight savings time.", timeZoneInfo));
            }

            cultureInfo = cultureInfo ?? CultureInfo.CurrentCulture;
            var calendar = cultureInfo.Calendar;
            ThrowExtensions.ThrowIfOutOfRange(year, "year", calendar.MinSupportedDateTime.Year, calendar.MaxSupportedDateTime.Year);

            var adjustments = GetAdjustment(timeZoneInfo.GetAdjustmentRules(), year);
            return new DaylightTime(adjustments.DaylightTransitionStart.ToFixed(year, calendar).ToDateTime(year), adjustments.DaylightTransitionEnd.ToFixed(year, calendar).ToDateTime(year), adjustments.DaylightDelta);
        }

        private static TimeZoneInfo.AdjustmentRule GetAdjustment(IEnumerable<TimeZoneInfo.AdjustmentRule> adjustments, int year)
        {
            var rules = adjustments as List<TimeZoneInfo.AdjustmentRule> ?? adjustments.ToList();
            // The year's rule with a daylight delta: a runtime that splits the year into a winter
            // and a summer rule (Mono) gives the summer one. Falls back to the last rule when no
            // such rule covers the year; an empty rule list makes Last throw.
            return rules.FirstOrDefault(adjustment => adjustment.DaylightDelta != TimeSpan.Zero && adjustment.DateStart.Year <= year && adjustment.DateEnd.Year >= year) ?? rules.Last();
        }

        /// <summary>
        /// Example for the second Sunday of March 2024: March 1 is Friday (5), so transitionDay =
        /// 2*7-6 = 8, and since 5 &gt; 0 it adds 7-5+0 = 2, giving March 10. Week 5 means the last
        /// such weekday: for the last Sunday of October 2024, October 1 is Tuesday (2), 29+5 = 34
        /// exceeds 31 days, so it steps back 7 to 27.
        /// </summary>
        private static TimeZoneInfo.TransitionTime ToFixed(this TimeZoneInfo.TransitionTime transition, int year, Calendar calendar)
        {
            if (transition.IsFixedDateRule)
            {
                return transition;
            }

            var firstDayOfWeek = (int)calendar.GetDayOfWeek(new DateTime(year, transition.Month, 1));
            var transitionDay = transition.Week * 7 - 6;
            var targetDayOfWeek = (int)transition.DayOfWeek;
            var resultDay = transitionDay + (firstDayOfWeek <= targetDayOfWeek ? targetDayOfWeek - firstDayOfWeek : 7 - firstDayOfWeek + targetDayOfWeek);

            resultDay -= resultDay > calendar.GetDaysInMonth(year, transition.Month) ? 7 : 0;
            return TimeZoneInfo.TransitionTime.CreateFixedDateRule(transition.TimeOfDay, transition.Month, resultDay);
        }

        /// <summary>
        /// Reads transition.Day, which is meaningful only for fixed-date rules, so ToFixed must run
        /// first; milliseconds of TimeOfDay are dropped.
        /// </summary>
        private static DateTime ToDateTime(this TimeZoneInfo.TransitionTime transition, int year)
        {
            return new DateTime(year, transition.Month, transition.Day, transition.TimeOfDay.Hour, transition.TimeOfDay.Minute, transition.TimeOfDay.Second);
        }
    }
}
