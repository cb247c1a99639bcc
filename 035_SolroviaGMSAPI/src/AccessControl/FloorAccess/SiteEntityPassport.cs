/*
 * Adds a read-only site number to a passport; it stays -1 unless a constructor taking a site sets
 * it, and FAG sorts and matches FAL entries by it.
 */
namespace Solrovia.GMS_API.AccessControl.FloorAccess
{
	/// <summary>
	/// For FAG and FAL
	/// </summary>
	[System.Serializable]
	public class SiteEntityPassport : Passport
	{
		public const short _UNDEFINED_SITE_ID_ = -1;
		private short  m_siteID = _UNDEFINED_SITE_ID_;
	
		public SiteEntityPassport()
		{
	
		}
		public SiteEntityPassport( short siteID, int entityID, string name ): base( entityID, name )
		{
			m_siteID = siteID;
		}
		public SiteEntityPassport( short siteID )
		{
			m_siteID = siteID;
		}
		public short SiteID{ get { return m_siteID; } }
	}

}
