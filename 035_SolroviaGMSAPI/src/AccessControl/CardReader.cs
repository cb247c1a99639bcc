using System;

namespace Solrovia.GMS_API.AccessControl
{
	/// <summary>
	/// Access Control card reader.
	/// </summary>
	[Serializable]
	public sealed class CardReader
	{
		/// <summary>
		/// Static fields initialise in textual order. MAX_CARD_ID must stay below the three
		/// maximums, or it would be built from zeros.
		/// </summary>
		public const int MAX_READERS_PER_SITE = 64;

		// initialised in the constructor - these values can only be set by the constructor
		private int m_SiteId;
		/// <summary>
		/// No setters are exposed, so site and reader IDs stay fixed after construction.
		/// </summary>
		private int m_ReaderId;

		/// <summary>
		/// SiteId to which this access control reader belongs to.
		/// </summary>
		public int SiteId	{ get { return m_SiteId; } }
		/// <summary>
		/// Reader id.
		/// </summary>
		public int ReaderId	{ get { return m_ReaderId; } }
		
		/// <summary>
		/// Reader name;
		/// </summary>
		public string Name          { get { return m_ReaderName; } }
		private string m_ReaderName = "";

		/// <summary>
		/// Constructor for the card reader.
		/// </summary>
		/// <param name="siteid"></param>
		/// <param name="readerid"></param>
		/// <param name="name"></param>
		public CardReader(int siteid, int readerid, string name)
		{
			m_SiteId = siteid;
			m_ReaderId = readerid;
			// A null or empty name leaves the reader name as "", so Name never returns null.
			if(name != null && name != string.Empty)
				m_ReaderName = name;
		}

		/// <summary>
		/// For convenience CardReader overrides equality test.
		/// </summary>
		/// <param name="o">the object to test for equadity with</param>
		/// <returns>a flag indicating whether or not the objects are equal</returns>
		public override bool Equals(System.Object o)
		{
			return  o is CardReader && (this == (CardReader)o);
		}

		/// <summary>
		/// Hash code consistent with Equals, built from site and reader IDs.
		/// </summary>
		/// <returns>a hash code for this reader</returns>
		public override int GetHashCode()
		{
			return unchecked((m_SiteId * 31) + m_ReaderId);
		}

		/// <summary>
		/// Overrides default equality operator to make on-the-fly comparison on right side argument null convenient.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator==(CardReader x, CardReader y)
		{
			if((object)x == null && (object)y == null) return true;
			if((object)x == null || (object)y == null) return false;

			// Only site and reader IDs decide equality, and the name is ignored. Reader 3 on site
			// 1 equals reader 3 on site 1 whatever each is called.
			return x.ReaderId == y.ReaderId && x.SiteId == y.SiteId;
		}

		/// <summary>
		/// Overrides default non-equality operator to make on-the-fly comparison on right side argument null convenient.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static bool operator!=(CardReader x, CardReader y)
		{
			return !(x==y);
		}
	}
}
