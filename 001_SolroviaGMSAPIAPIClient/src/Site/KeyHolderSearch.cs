/*
 * Pages through key-holder search results for one set of criteria, in the same way CardsSearch
 * does for cards but without resolving named IDs. The constructor blanks the Name or Position
 * filter when it contains one of ; -- / \ . *. GetFirstN and GetChunk then call
 * KeyHolderSearch.GetKeyHolders again and again, moving a KeyHolderID cursor from the edge of each
 * batch, until howMany entries are gathered or a batch is empty.
 */
using System;
using System.Collections;
using Solrovia.GMS_API.Data;

namespace Solrovia.GMS_API.APIClient.Site
{
	public class KeyHolderSearch
	{
		Data.KeyHolderSearch.KeyHolderSearchCriteria m_criteria;

		internal KeyHolderSearch ( Data.KeyHolderSearch.KeyHolderSearchCriteria	criteria )
		{
			// Name and Position must be non-null, since Contains is called on them; a Position
			// such as "Mgr." becomes "".
			m_criteria	= criteria;
			if (m_criteria.Name.Contains(";"))
				m_criteria.Name = "";
			if (m_criteria.Name.Contains("--"))
				m_criteria.Name = "";
			if (m_criteria.Name.Contains("/"))
				m_criteria.Name = "";
			if (m_criteria.Name.Contains(@"\"))
				m_criteria.Name = "";
			if (m_criteria.Name.Contains("."))
				m_criteria.Name = "";
			if (m_criteria.Name.Contains("*"))
				m_criteria.Name = "";

			if (m_criteria.Position.Contains(";"))
				m_criteria.Position = "";
			if (m_criteria.Position.Contains("--"))
				m_criteria.Position = "";
			if (m_criteria.Position.Contains("/"))
				m_criteria.Position = "";
			if (m_criteria.Position.Contains(@"\"))
				m_criteria.Position = "";
			if (m_criteria.Position.Contains("."))
				m_criteria.Position = "";
			if (m_criteria.Position.Contains("*"))
				m_criteria.Position = "";
		}


		public int		GetKeyHolderCount ()
		{
			return Database.KeyHolders.KeyHolderSearch.GetKeyHolderCount ( m_criteria, null );
		}

		public
		Data.KeyHolderSearch.KeyHolderSearchResultEntry []
						GetFirstN			( int			howMany )
		{

			ArrayList				entryList	= new ArrayList ();
			KeyHolderUniqueID		uniqueID	= null;
			// As in CardsSearch, every request asks for howMany rows, whatever is still missing.
			int						n			= howMany;
			string					sFunc		= "";

			while ( true )
			{
				ArrayList		results	= Database.KeyHolders.KeyHolderSearch.GetKeyHolders (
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

				// The cursor becomes the last KeyHolderID of the batch and the next call is
				// exclusive, so paging resumes after it. Entries in the final batch beyond howMany
				// are dropped.
				uniqueID		= ((Data.KeyHolderSearch.KeyHolderSearchResultEntry) results [ results.Count -1 ]).KeyHolderID;
				foreach ( Data.KeyHolderSearch.KeyHolderSearchResultEntry result in results )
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

			return (Data.KeyHolderSearch.KeyHolderSearchResultEntry []) entryList.ToArray ( typeof ( Data.KeyHolderSearch.KeyHolderSearchResultEntry ) );
		}





		public 
		Data.KeyHolderSearch.KeyHolderSearchResultEntry []
						GetChunk			(
												int					howMany,
												KeyHolderUniqueID	startFrom,
												bool				bForward,
												bool				bInclusive
											)
		{

			ArrayList			entryList	= new ArrayList ();
			int					n			= howMany;
			string				sFunc		= "";



			while ( true )
			{
				ArrayList		results	= Database.KeyHolders.KeyHolderSearch.GetKeyHolders (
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

				// Only the first call uses the caller's bInclusive, so the cursor entry is not
				// requested again.
				bInclusive = false;
				if ( bForward )
					startFrom		= ((Data.KeyHolderSearch.KeyHolderSearchResultEntry) results [ results.Count -1 ]).KeyHolderID;
				else
					startFrom		= ((Data.KeyHolderSearch.KeyHolderSearchResultEntry) results [ 0 ]).KeyHolderID;

				// Going backward, each batch is read from its end and the cursor moves to its
				// first item. The final Reverse puts the entries back in batch order: a batch P Q
				// R with howMany 2 yields R, Q, returned as Q R.
				for ( int i = bForward ? 0 : results.Count-1, count = bForward ? results.Count : -1, di = bForward ? 1 : -1; i != count; i += di )
				{
					Data.KeyHolderSearch.KeyHolderSearchResultEntry	result = (Data.KeyHolderSearch.KeyHolderSearchResultEntry) results [ i ];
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

			return (Data.KeyHolderSearch.KeyHolderSearchResultEntry []) entryList.ToArray ( typeof ( Data.KeyHolderSearch.KeyHolderSearchResultEntry ) );
		}
	}
}
