using System;
using System.Text;

namespace Solrovia.Gms.EventDispatching
{	
	/// <summary>
	/// Range class
	/// </summary>
	[Serializable()]
	public class Range
    {
		/// <summary>
		/// Doubles as the "void" marker in From and the open upper bound in To, so a range can
		/// never start at 0xFFFFFFFF.
		/// </summary>
		public const UInt32 _Unlimited = 0xFFFFFFFF;

		private UInt32 m_from;
		/// <summary>
		/// A default range runs from 0 to the top, so it holds every value.
		/// </summary>
		private UInt32 m_to = _Unlimited;


		/// <summary>
		/// GetLowerBound
		/// </summary>
		public UInt32 From
		{
			get { return m_from; }
			set { m_from = value; }
		}

		public UInt32 To
		{
			get { return m_to; }
			set { m_to = value; }
		}

        public Range() { }

        public Range(UInt32 from, UInt32 to) 
        {
            m_from = from;
            m_to = to;
        }

        public Range Clone() 
        {
            return new Range(m_from, m_to); 
        } 

		/// <summary>
		/// Void 
		/// A "void" range has a lower limit that is _Unlimited
		/// </summary>
		void Void()
		{
			m_from = _Unlimited;
		}

		/// <summary>
		/// IsVoid
		/// </summary>
		bool IsVoid()
		{
			return (m_from == _Unlimited);
		}
	
		/// <summary>
		/// Contains
		/// </summary>
		public bool Contains(UInt32 val)
		{
			return !IsVoid() &&				// we are not a void range
				   (val >= m_from) &&		// the value is bigger than the low index
				   (val <= m_to);			// the value is smaller than the upper index
		}

		/// <summary>
		/// Encapsulates
		/// </summary>
		bool Encapsulates(Range other)
        {
			return (m_from <= other.m_from) && (m_to >= other.m_to);
		}

		/// <summary>
		/// Encapsulation
		/// </summary>
		bool Encapsulation(Range other)
        {
			// When the other range is larger, this range takes its bounds so the caller can void
			// the other one.
			if (Encapsulates(other)) 
			{
				return true;
			}
			else if (other.Encapsulates(this))
			{
				// The other range is a bigger 
				m_from = other.m_from;
				m_to = other.m_to;

				return true;
			}
			else 
			{
				return false;
			}
		}


		/// <summary>
		/// Merge
		/// </summary>
		bool Merge(Range other)
        {
			// Extends upward when the other starts inside or right after this one; m_to + 1 wraps
			// to 0 when To is _Unlimited.
			if ((other.m_from <= m_to) ||                   // other from is inside this
				(other.m_from == m_to + 1)) 
			{                     // other from is just after this end
				if (other.m_to >= m_to)						// make sure other is bigger than us
				{
					m_to = other.m_to;
					return true;
				}
			}
			if (other.m_from <= m_from)					// other from is inside the begining of this
			{
				// Extends downward when the other ends inside or right before this one; m_from - 1
				// wraps when From is 0.
				if ((other.m_to >= m_from) ||                 // other to is inside the beginning of this
                    (other.m_to == m_from - 1))
				{              // other to is just before this beginning
					m_from = other.m_from;
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// MergeTwoSetsOfRanges
		/// </summary>
		public static Range[] MergeTwoSetsOfRanges(Range[] ranges1, Range[] ranges2)
        {
			// Combine into a bigger array
			Range[] combinedRanges = new Range[ranges1.Length + ranges2.Length];
			int i;
			for (i = 0; i < ranges1.Length; i++)	// copy first batch
            {
				combinedRanges[i] = ranges1[i].Clone();
			}
			for (i = 0; i < ranges2.Length; i++)	// copy second batch
            {
				combinedRanges[i + ranges1.Length] = ranges2[i].Clone();
			}

			// Tracks how many ranges survive so the result has no gaps; e.g. [1-5],[3-9],[10-12]
			// becomes [1-12].
			int realSize = combinedRanges.Length;

			// 1) Remove encapsulations
			int j;
			for (i = 0; i < combinedRanges.Length - 1; i++)	
			{
				if (!combinedRanges[i].IsVoid())
				{
					for (j = i+1; j < combinedRanges.Length; j++)	
					{
						if (!combinedRanges[j].IsVoid())
						{
							if (combinedRanges[i].Encapsulation(combinedRanges[j])) 
							{
								combinedRanges[j].Void();
								realSize--;
							}
						}
					}
				}
			}

			// 2) Merge
			for (i = 0; i < combinedRanges.Length - 1; i++)	
			{
				if (!combinedRanges[i].IsVoid())
				{
					for (j = i+1; j < combinedRanges.Length; j++)	
					{
						if (!combinedRanges[j].IsVoid())
						{
							if (combinedRanges[i].Merge(combinedRanges[j])) 
							{
								combinedRanges[j].Void();
								realSize--;
							}
						}
					}
				}
			}
			Range[] finalCleanedRanges = new Range[realSize];
			int count = 0;

			// Copy the void-less ranges to result
			for (i = 0; i < combinedRanges.Length; i++)			
			{
				if (!combinedRanges[i].IsVoid())
				{
					finalCleanedRanges[count++] = combinedRanges[i];
				}
			}
			return finalCleanedRanges;
		}

		/// <summary>
		/// ToString
		/// </summary>
		public static string ToString(Range[] ranges)
        {
			// Null and empty both give an empty string.
			if ((ranges == null) || (ranges.Length == 0)) return "";

			StringBuilder ranges_str = new StringBuilder();
			for (int i = 0; i < ranges.Length; ++i) 
			{
				ranges_str.AppendFormat("{0},{1}",ranges[i].m_from,ranges[i].m_to);
				if (i != ranges.Length - 1)
				{
					ranges_str.Append(",");
				}
			}
			return ranges_str.ToString();
		}		
	}
}
