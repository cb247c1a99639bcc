using System;

namespace Solrovia.GMS_API.Partitioning
{
	/// <summary>An inclusive range of numbers (sites, card codes, card types).</summary>
	[Serializable]
	public struct Range<T>
	{
		public T start;
		public T end;

		public Range(T start, T end)
		{
			this.start = start;
			this.end = end;
		}
	}

	/// <summary>
	/// What part of the system an operator may see, as read by OperatorPartition: site ranges, card
	/// types and card-number ranges. Ranges come in flat arrays of start/end pairs; a null array
	/// sets no constraint.
	/// </summary>
	[Serializable]
	public class PartitioningInfo
	{
		public PartitioningInfo(short[] siteRanges, int[] readers, byte[] timegroups, byte[] cardTypes,
			uint[] cardRanges, string siteGroupName)
		{
			SiteRanges = ToRanges(siteRanges);
			CardTypeRange = ToRanges(cardTypes);
			CardRanges = ToRanges(cardRanges);
		}

		private static Range<T>[] ToRanges<T>(T[] pairs)
		{
			if (pairs == null) return null;
			Range<T>[] ranges = new Range<T>[pairs.Length / 2];
			for (int i = 0; i < ranges.Length; i++)
				ranges[i] = new Range<T>(pairs[2 * i], pairs[2 * i + 1]);
			return ranges;
		}

		public Range<short>[] SiteRanges { get; }
		public Range<byte>[] CardTypeRange { get; }
		public Range<uint>[] CardRanges { get; }

		/// <summary>True when the operator is limited to some sites.</summary>
		public bool SitesConstraint { get { return SiteRanges != null; } }

		public bool CanSeeSite(int site)
		{
			if (!SitesConstraint) return true;
			foreach (Range<short> range in SiteRanges)
				if (site >= range.start && site <= range.end) return true;
			return false;
		}
	}
}

namespace Solrovia.GMS_API.RTU
{
	/// <summary>A point of an RTU: the RTU (site) number, the kind of point and its I/O number.</summary>
	[Serializable]
	public class PointID
	{
		public PointID(ushort rtuNo, Solrovia.GMS_API.Data.ePointType pointType, ushort ioNo)
		{
			RtuNo = rtuNo;
			PointType = pointType;
			IO_No = ioNo;
		}

		public ushort RtuNo { get; }
		public Solrovia.GMS_API.Data.ePointType PointType { get; }
		public ushort IO_No { get; }
	}
}
