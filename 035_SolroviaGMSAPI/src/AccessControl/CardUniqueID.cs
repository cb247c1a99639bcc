using System;

namespace Solrovia.GMS_API.AccessControl
{
	/// <summary>
	/// Unique identifier that defines access control card in the access control system.
	/// </summary>
	[Serializable]
	public class CardUniqueID
	{
		/// <summary>
		/// Card code maximum:
		/// </summary>
		public static uint MAX_CARD_CODE = uint.MaxValue;

		/// <summary>
		/// Issue no maximum:
		/// </summary>
		public static byte MAX_ISSUE_NO = byte.MaxValue;

		/// <summary>
		/// Facility no maximum: 65535 (2^16-1).
		/// </summary>
		public static ushort MAX_FACILITY_NO = ushort.MaxValue;

		/// <summary>
		/// Combined maximums of card code, facility no and issue no.
		/// </summary>
		public static CardUniqueID MAX_CARD_ID = new CardUniqueID(MAX_CARD_CODE, MAX_ISSUE_NO, MAX_FACILITY_NO);

		private uint m_Cardcode = MAX_CARD_CODE;
		private byte m_IssueNo = MAX_ISSUE_NO;
		private ushort m_Facility = MAX_FACILITY_NO;

		//------------------------------------------
		//          public methods
		//------------------------------------------

		/// <summary>
		/// Default constructor.
		/// </summary>
		public CardUniqueID()
		{
		}

		/// <summary>
		/// Creates copy of CardUnqiueID from given id.
		/// </summary>
		/// <param name="id">given id to create copy of</param>
		public CardUniqueID(CardUniqueID id)
		{
			m_Cardcode = id.CardCode;
			m_IssueNo = id.IssueNo;
			m_Facility = id.Facility;
		}

		/// <summary>
		/// Creates unique card id from cardcode, issue no and facility.
		/// </summary>
		/// <param name="CardCode">card code</param>
		/// <param name="issue">issue no</param>
		/// <param name="fac">facility</param>
		public CardUniqueID(uint CardCode, byte issue, ushort fac)
		{
			m_Cardcode = CardCode;
			m_IssueNo = issue;
			m_Facility = fac;
		}

		/// <summary>
		/// Examples of valid parameters:
		/// "12345678" - will be parsed as cardcode = 12345678, issue = 0, fac = 0,
		/// "3211231123/2" - will be parsed as cardcode = 3211231123, issue = 2 and fac = 0,
		/// "1/2/31234" - will be parsed as cardcode = 1, issue = 2, fac = 31234.
		/// </summary>
		/// <param name="stringnum">string num, in the format "cardcode/issue/facility"</param>
		public CardUniqueID(string stringnum)
		{
			// A null string throws here. Every part that is missing or empty falls back to 0.
			string[] tokens = stringnum.Split('/');

			uint _CardCode = 0;
			byte _Issue = 0;
			ushort _Facility = 0;

			if(tokens != null && tokens.Length > 0) 
				try
				{
					// Parsing stops at the first bad part, which is swallowed. Parts parsed before
					// it keep their values and the rest stay 0. For example, "12/300/5" gives
					// 12/0/0, because 300 overflows a byte.
					if(tokens[0].Length > 0) _CardCode	= Convert.ToUInt32	(tokens[0]);
					if(tokens.Length > 1 && tokens[1].Length > 0) _Issue = Convert.ToByte(tokens[1]);
					if(tokens.Length > 2 && tokens[2].Length > 0) _Facility	= Convert.ToUInt16	(tokens[2]);
				}
				catch{}

			m_Cardcode	= _CardCode;
			m_IssueNo	= _Issue;
			m_Facility	= _Facility;
		}

		/// <summary>
		/// Card code
		/// </summary>
		public uint CardCode
		{
			get { return m_Cardcode;}
			set{m_Cardcode = value;}
		}

		/// <summary>
		/// Issue no
		/// </summary>
		public byte IssueNo
		{
			get { return m_IssueNo;}
			set{m_IssueNo = value;}
		}

		/// <summary>
		/// Facility no
		/// </summary>
		public ushort Facility
		{
			get { return m_Facility;}
			set{m_Facility = value;}
		}

		/// <summary>
		/// Gets cardcode/issueno/facility string from the unique id.
		/// </summary>
		/// <returns>string info about the card</returns>
		public override string ToString()
		{
			// Output uses the same "cardcode/issue/facility" form the string constructor parses,
			// so for example 1/2/31234 round-trips.
			return string.Format("{0}/{1}/{2}", m_Cardcode, m_IssueNo, m_Facility);
		}

		//------------------------------------------
		//          static methods
		//------------------------------------------

		/// <summary>
		/// Equality check in case when right side argument is null and using "as" 
		/// instead of "simple" cast messed up original comparison.
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public override bool Equals(System.Object obj)
		{
			return  obj is CardUniqueID && (this == (CardUniqueID)obj);
		}

		/// <summary>
		/// Overrides default equality operator to make on-the-fly comparison on right side argument null convenient.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator==(CardUniqueID x, CardUniqueID y)
		{
			if((object)x == null && (object)y == null) return true;
			if((object)x == null || (object)y == null) return false;

			return x.CardCode == y.CardCode && x.IssueNo == y.IssueNo && x.Facility == y.Facility;
		}

		/// <summary>
		/// Overrides default non-equality operator to make on-the-fly comparison on right side argument null convenient.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator!=(CardUniqueID x, CardUniqueID y)
		{
			return !(x==y);
		}

		public override int GetHashCode()
		{
			// Every instance returns the same hash, so equal IDs always share a hash, even after
			// their settable fields change.
			return 0;
		}

		/// <summary>
		/// Sets card code, issue no and facility to 0.
		/// </summary>
		public void Reset()
		{
			// After Reset the ID is 0/0/0, which differs from the default constructor's
			// all-maximum values.
			m_Cardcode = 0;
			m_IssueNo = 0;
			m_Facility = 0;
		}
	}
}
