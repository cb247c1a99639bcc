/*
 * Models floor access in two layers: a FAL is a per-site list of floor group and time zone pairs,
 * and a FAG collects FAL passports, keeping one per site in site-number order. AddFloorGroup
 * refuses a floor group already paired with another time group, and AddFAL replaces the entry of a
 * site it already holds.
 */
using System;
using System.Collections;

namespace Solrovia.GMS_API.AccessControl.FloorAccess
{
	/// <summary>
	/// Summary description for FloorGrpAndTimeZone.
	/// </summary>
	[System.Serializable]
	public sealed class FloorGroupAndTimeZone
	{
		private SiteEntityPassport m_floorgroupPsp	= null;
		private Passport m_tzonePsp	= null;

		public FloorGroupAndTimeZone()
		{
		}
		public FloorGroupAndTimeZone( SiteEntityPassport floorGrpPsp, Passport tzPsp )
		{
			m_floorgroupPsp	= floorGrpPsp;
			m_tzonePsp		= tzPsp;
		}

		public SiteEntityPassport FloorGroup
		{
			get{ return m_floorgroupPsp; }
			set{ m_floorgroupPsp = value; }
		}
		public Passport TimeGroup
		{
			get{ return m_tzonePsp; }
			set{ m_tzonePsp = value; }
		}
	}

	/// <summary>
	/// Summary description for FloorAccessLevel.
	/// </summary>
	[System.Serializable]
	public sealed class FAL : SiteEntityPassport
	{
		/// <summary>
		/// AddFloorGroup uses this as its entry cap, so a FAL holds at most 8 pairs.
		/// </summary>
		public const int MAX_FALS_PER_SITE = 8;

		private ArrayList m_floorGrpTZs = new ArrayList();

		public FAL(): base( -1 )
		{
		}
		public FAL( short siteno, int id, string name ): base( siteno, id, name )
		{
		}
		public ArrayList FloorGrpsTZs
		{
			get { return m_floorGrpTZs; }
			set	{ m_floorGrpTZs = value; }
		}

		public void AddFloorGroup( FloorGroupAndTimeZone floorGrpTZ )
		{
			// Max 8 floor groups per FAL
			if( m_floorGrpTZs.Count < MAX_FALS_PER_SITE )
			{
				// The count test runs first, so with 8 entries even re-adding an identical pair
				// throws.
				FloorGroupAndTimeZone[] tmp = (FloorGroupAndTimeZone[])m_floorGrpTZs.ToArray( typeof( FloorGroupAndTimeZone ) );
				for( int i=0; i<m_floorGrpTZs.Count; i++ )
				{
					if( tmp[i].FloorGroup.ID == floorGrpTZ.FloorGroup.ID )
					{
						// Matching floor group and time group IDs make the call a no-op; a
						// different time group throws.
						if( tmp[i].TimeGroup.ID == floorGrpTZ.TimeGroup.ID )
							return;
						else
							throw(new Exception("This floor group has been assigned with different timezone"));
					}
				}
				m_floorGrpTZs.Add( floorGrpTZ );
			}
			else
				throw(new Exception("Only "+MAX_FALS_PER_SITE+" floor groups access per site"));
		}
		public void RemoveFloorGroup( int floorGrpId )
		{
			if( m_floorGrpTZs == null ) return;
			if( m_floorGrpTZs.Count > 0 )
			{
				FloorGroupAndTimeZone[] tmp = (FloorGroupAndTimeZone[])m_floorGrpTZs.ToArray( typeof( FloorGroupAndTimeZone ) );
				for( int i=0; i<m_floorGrpTZs.Count; i++ )
				{
					if( tmp[i].FloorGroup.ID == floorGrpId )
					{
						// Only the first entry with a matching floor group ID is removed; an
						// unknown ID leaves the list unchanged.
						m_floorGrpTZs.RemoveAt( i );
						break;
					}
				}		// for
			}	// if
		}		// RemoveFloorGroup
	}

	/// <summary>
	/// Summary description for FloorAccessGroup.
	/// </summary>
	[System.Serializable]
	public sealed class FAG : Passport
	{
		public const int MAX_SITES = 10000;

		/// <summary>
		/// Stays null until AddFAL or the FloorAccess getter creates it.
		/// </summary>
		private ArrayList m_falPassports = null;

		public FAG()
		{
		}
		public FAG( int id, string name ) : base( id, name )
		{
		}

		/// <summary>
		/// The getter returns a new array, so edits to it do not reach the FAG; the setter copies
		/// the given items without sorting them.
		/// </summary>
		public SiteEntityPassport[] FloorAccess
		{
			get
			{
				if( m_falPassports == null )
					m_falPassports = new ArrayList();
				return (SiteEntityPassport[])m_falPassports.ToArray( typeof( SiteEntityPassport ) ); 
			}
			set
			{
				m_falPassports = new ArrayList( value );
			}
		}

		/// <summary>
		/// Returns the index of the first entry whose SiteID equals siteno, or -1 when none matches
		/// or the list is null.
		/// </summary>
		private int CheckSite( short siteno )
		{
			int index = -1;
			if( m_falPassports == null ) return index;
			index = 0;
			for( ; index<m_falPassports.Count; index++ )
			{
				SiteEntityPassport psp = (SiteEntityPassport)m_falPassports[index];
				if( psp.SiteID == siteno )
					return index;
			}
			return -1;
		}
		public void AddFAL( SiteEntityPassport falPsp )
		{
			int index = CheckSite( falPsp.SiteID );
			if( index == -1 )
			{
				if( m_falPassports == null )
					m_falPassports = new ArrayList();
				m_falPassports.Add( falPsp );
				// Only a new site triggers a sort; a replacement keeps the same site in the same
				// slot, so the order holds.
				SortBySiteNo();
			}
			else
				m_falPassports[index] = falPsp;		// replace
		}
		/// <summary>
		/// Matching is by site only, so the FAL held for that site is removed whatever its ID.
		/// </summary>
		public void RemoveFAL( SiteEntityPassport falPsp )
		{
			int index = CheckSite( falPsp.SiteID );
			if( index != -1 )
				m_falPassports.RemoveAt( index );
		}

		private void SortBySiteNo()
		{
			if( m_falPassports != null && m_falPassports.Count > 0 )
			{
				FAGSort sorter = new FAGSort();
				m_falPassports.Sort( sorter );
			}
		}

		/// <summary>
		/// Comparer class to sort floor access levels by site number
		/// </summary>
		private class FAGSort : IComparer
		{
			public int Compare(object x, object y)
			{
				// Short site IDs subtract into an int without overflow: sites 3 and 12 give -9,
				// placing site 3 first.
				return ((SiteEntityPassport)x).SiteID - ((SiteEntityPassport)y).SiteID;
			}
		}
	}
}
