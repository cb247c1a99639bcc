/*
 * Runs paged cardholder searches over one set of criteria and returns the results as arrays. The
 * constructor blanks name filters that contain certain characters. GetFirstN and GetChunk then
 * call CardholderSearch.GetCards again and again, each time moving a cursor to the CardID at the
 * edge of the last batch, until the requested count is collected or a batch comes back empty.
 * Finally each entry's status and department is passed through NamedIDManager.Resolve.
 */
using System;
using System.Collections;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.Data.AccessControl;
using Solrovia.GMS_API.Data.CardSearch;
using Solrovia.GMS_API.ServerEnvironment.NamedIDs;

namespace Solrovia.GMS_API.APIClient.AccessControl
{
	public class CardsSearch
	{
		private CardSearchCriteria	m_criteria;

		internal CardsSearch ( CardSearchCriteria	criteria )
		{
			// FirstName and LastName must be non-null, because Contains is called on them. A name
			// containing any of ; -- / \ . * is replaced by an empty string, so "O.Brien" becomes
			// "" before any query runs.
			m_criteria	= criteria;
			if (m_criteria.FirstName.Contains(";"))
				m_criteria.FirstName = "";
			if (m_criteria.FirstName.Contains("--"))
				m_criteria.FirstName = "";
			if (m_criteria.FirstName.Contains("/"))
				m_criteria.FirstName = "";
			if (m_criteria.FirstName.Contains(@"\"))
				m_criteria.FirstName = "";
			if (m_criteria.FirstName.Contains("."))
				m_criteria.FirstName = "";
			if (m_criteria.FirstName.Contains("*"))
				m_criteria.FirstName = "";

			if (m_criteria.LastName.Contains(";"))
				m_criteria.LastName = "";
			if (m_criteria.LastName.Contains("--"))
				m_criteria.LastName = "";
			if (m_criteria.LastName.Contains("/"))
				m_criteria.LastName = "";
			if (m_criteria.LastName.Contains(@"\"))
				m_criteria.LastName = "";
			if (m_criteria.LastName.Contains("."))
				m_criteria.LastName = "";
			if (m_criteria.LastName.Contains("*"))
				m_criteria.LastName = "";
		}

		public int		GetCardsCount ()
		{
			ushort operatorId = 0;

			return Solrovia.GMS_API.Database.CardAccess.CardholderSearch.GetCardsCount ( 
				operatorId, 
				m_criteria,
				false,
				false, 
				null
				);
		}

		public
		Data.CardSearch.CardSearchResultEntry []
						GetFirstN			( int		howMany )
		{

			ArrayList			entryList	= new ArrayList ();
			CardUniqueID		uniqueID	= null;
			// n stays equal to howMany on every pass, so each GetCards call asks for a full page
			// even when fewer entries are still needed; the inner break drops the surplus.
			int					n			= howMany;
			string				sFunc		= "";

			while ( true )
			{
				ArrayList	results;
				results	= Database.CardAccess.CardholderSearch.GetCards (
					m_criteria,
					n,
					uniqueID, 
					true, 
					false, 
					sFunc
				);

				if ( results.Count == 0 )
				{
					break;
				}

				// The cursor is the last CardID of this batch and is passed with inclusive false,
				// so the next batch starts after it. Example: with howMany 5, a first batch of 3
				// and a second of 5, all three are kept, then two from the second batch, and the
				// loop ends.
				uniqueID		= ((CardSearchResultEntry) results [ results.Count - 1 ]).CardID;
				foreach ( CardSearchResultEntry result in results )
				{
					entryList.Add ( result );
					if ( entryList.Count == howMany )
					{
						break;
					}
				}

				if ( entryList.Count == howMany )
				{
					break;
				}
			}

            // We got the list in memory, now iterate over it and for each item fill the 
            // named IDs used in that item

			NamedIDManager	mgr	= new NamedIDManager ();
			// One NamedID is reused for every lookup, with its Type and Name reset before each
			// Resolve call.
			NamedID			id	= new NamedID ( NamedIDType.None );
			foreach ( CardSearchResultEntry entry in entryList )
			{
				id.Type		= NamedIDType.CARD_STATUS;
				id.Name		= entry.CardStatus;
				mgr.Resolve ( ref id );

				id.Type		= NamedIDType.CARD_DEPARTMENT;
				id.Name		= entry.Department;
				mgr.Resolve ( ref id );
			}

			return (CardSearchResultEntry []) entryList.ToArray ( typeof ( CardSearchResultEntry ) );
		}





		public 
		Data.CardSearch.CardSearchResultEntry []
						GetChunk			(
												int			howMany,
												CardUniqueID		startFrom,
												bool		bForward,
												bool		bInclusive
											)
		{

			ArrayList			entryList	= new ArrayList ();
			int					n			= howMany;
			string				sFunc		= "";

			while ( true )
			{
				ArrayList results;
				results	= Database.CardAccess.CardholderSearch.GetCards (
					m_criteria,
					n,
					startFrom, 
					bForward, 
					bInclusive, 
					sFunc
				);

				if ( results.Count == 0 )
				{
					break;
				}

				// Only the first request uses the caller's bInclusive; later requests exclude the
				// cursor so its entry is not fetched again.
				bInclusive = false;
				if ( bForward )
					startFrom		= ((CardSearchResultEntry) results [ results.Count -1 ]).CardID;
				else
					startFrom		= ((CardSearchResultEntry) results [ 0 ]).CardID;

				// A backward batch is walked from its last item to its first, which the code
				// treats as nearest startFrom, and the cursor moves to results[0]. Example:
				// backward, howMany 3, batch A B C D adds D, C, B; the Reverse below returns B C
				// D.
				for ( int i = bForward ? 0 : results.Count-1, count = bForward ? results.Count : -1, di = bForward ? 1 : -1; i != count; i += di )
				{
					CardSearchResultEntry	result = (CardSearchResultEntry) results [ i ];
					entryList.Add ( result );
					if ( entryList.Count == howMany )
					{
						break;
					}
				}

				if ( entryList.Count == howMany )
				{
					break;
				}
			}

			if ( !bForward )
			{
				entryList.Reverse ();
			}

            // We got the list in memory, now iterate over it and for each item fill the 
            // named IDs used in that item

			NamedIDManager	mgr	= new NamedIDManager ();
			NamedID			id	= new NamedID ( NamedIDType.None );
			foreach ( CardSearchResultEntry entry in entryList )
			{
				id.Type		= NamedIDType.CARD_STATUS;
				id.Name		= entry.CardStatus;
				mgr.Resolve ( ref id );

				id.Type		= NamedIDType.CARD_DEPARTMENT;
				id.Name		= entry.Department;
				mgr.Resolve ( ref id );
			}

			return (CardSearchResultEntry []) entryList.ToArray ( typeof ( CardSearchResultEntry ) );
		}
	}
}
