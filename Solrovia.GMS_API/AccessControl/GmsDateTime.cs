using System;
using System.Globalization;

namespace Solrovia.GMS_API
{
	/// <summary>
	/// A GMS date: a day number counted from 30 Dec 1899 (0 = no date), with the time of day in
	/// seconds.
	/// </summary>
	[Serializable]
	public class GmsDateTime
	{
		private static readonly DateTime DayZero = new DateTime(1899, 12, 30);

		public GmsDateTime(DateTime dateTime)
		{
			Date = (long)(dateTime.Date - DayZero).TotalDays;
			Time = (int)dateTime.TimeOfDay.TotalSeconds;
		}

		public GmsDateTime(long date) { Date = date; }

		public GmsDateTime(long date, int time) { Date = date; Time = time; }

		public long Date { get; set; }

		/// <summary>Seconds since midnight.</summary>
		public int Time { get; set; }

		/// <summary>Day 0 stands for "no date" (e.g. a card that never expires).</summary>
		public bool AllowZero { get; set; }

		public DateTime ToDateTime(bool withTime)
		{
			DateTime day = DayZero.AddDays(Date);
			return withTime ? day.AddSeconds(Time) : day;
		}

		public static string ToDateString(int date)
		{
			return date == 0 ? string.Empty : DayZero.AddDays(date).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture);
		}

		/// <summary>The date an RTU logged with the time it sent, read as UTC unless localTime.</summary>
		public static DateTime CalculateRtuDateTime(DateTime date, byte hour, byte minute, byte second, bool localTime)
		{
			DateTime dt = date.Date.Add(new TimeSpan(hour, minute, second));
			return localTime ? dt : DateTime.SpecifyKind(dt, DateTimeKind.Utc).ToLocalTime();
		}

		public override bool Equals(object obj) { return obj is GmsDateTime && this == (GmsDateTime)obj; }
		public override int GetHashCode() { return Date.GetHashCode() ^ Time; }

		public static bool operator ==(GmsDateTime x, GmsDateTime y)
		{
			if ((object)x == null || (object)y == null) return (object)x == (object)y;
			return x.Date == y.Date && x.Time == y.Time;
		}

		public static bool operator !=(GmsDateTime x, GmsDateTime y) { return !(x == y); }
	}
}
