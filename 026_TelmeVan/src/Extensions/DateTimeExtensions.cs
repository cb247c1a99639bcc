/*
 * Day-boundary helpers for DateTime and nullable DateTime, plus a conversion to milliseconds since
 * the Unix epoch.
 */
using System;

namespace TelmeVan.Extensions
{
    public static class DateTimeExtensions
    {
        public static DateTime StartOfDay(this DateTime d)
        {
            // Subtracts each time component in turn, keeping the date and Kind, so 14:30:15.250
            // becomes 00:00:00.000 on the same day.
            var d2 = d.AddHours(-1 * d.Hour);
            d2 = d2.AddMinutes(-1 * d.Minute);
            d2 = d2.AddSeconds(-1 * d.Second);
            d2 = d2.AddMilliseconds(-1 * d.Millisecond);
            return d2;
        }

        public static DateTime EndOfDay(this DateTime d)
        {
            // Steps to the next midnight and back one millisecond, so 14:30 on any day gives
            // 23:59:59.999 that day; on the last representable day AddDays throws.
            var d2 = d.AddDays(1);
            d2 = d2.StartOfDay();
            d2 = d2.AddMilliseconds(-1);

            return d2;
        }

        public static DateTime? StartOfDay(this DateTime? d)
        {
            // Null passes through unchanged.
            if (d != null)
            {
                d = ((DateTime)d).StartOfDay();
            }
            return d;
        }

        public static DateTime? EndOfDay(this DateTime? d)
        {
            if (d != null)
            {
                d = ((DateTime)d).EndOfDay();
            }
            return d;
        }

        public static double ToUnixEpoch(DateTime dateTime)
        {
            DateTime epoch = new DateTime(1970, 01, 01);
            // ToUniversalTime treats Unspecified values as local time before the difference is
            // taken.
            DateTime normalizedTime = dateTime.ToUniversalTime();

            TimeSpan t = new TimeSpan(normalizedTime.Ticks - epoch.Ticks);

            // The result is in milliseconds with a fractional part, not seconds.
            return t.TotalMilliseconds;
        }

    }


}
