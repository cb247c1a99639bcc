/*
 * Declares Floor, a passport with a per-site floor-count constant, and FloorGroup, a site-bound
 * passport whose Floors list starts null and is read and replaced as a whole.
 */
using System.Collections;

namespace Solrovia.GMS_API.AccessControl.FloorAccess
{
	/// <summary>
	/// Summary description for Floor.
	/// </summary>
	[System.Serializable]
	public sealed class Floor : Passport
	{
		public const int MAX_FLOORS_PER_SITE = 128;

		public Floor() { }
	}

	/// <summary>
	/// Summary description for FloorGroup.
	/// </summary>
	[System.Serializable]
	public sealed class FloorGroup : SiteEntityPassport
	{
		private ArrayList m_floors = null;

		public FloorGroup()
		{
		}
		public FloorGroup( short siteID, int id, string name ) : base( siteID, id, name )
		{
		}
		public ArrayList Floors
		{
			get{ return m_floors; }
			set{ m_floors= value; }
		}
	}
}
