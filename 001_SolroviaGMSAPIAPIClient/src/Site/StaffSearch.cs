using System;
using Solrovia.GMS_API.Database.Staff;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.Staff;
using Solrovia.GMS_API.Data.Exceptions;
using System.Collections;

namespace Solrovia.GMS_API.APIClient.Site
{
	/// <summary>
	/// This class provides information about GMS database staff records. 
	/// <para>Use <see cref="Solrovia.GMS_API.Database.Staff.StaffSearch"/> to initialize conditions for faster search of staff records.</para>
	/// <para>
	///	<note type="info">
	///	StaffSearch. [type|category] [value] [type|category] [value] ...<br />
	///	type/category:<br />
	///	- Name<br />
	///	- Position
	///	</note>
	///	</para>
	/// <example>
	/// Here is an example of the APIClientContext.Staff classes usage:
	/// <code>
	/// APIClientContext ctx = new APIClientContext();
	/// 
	/// //Initializing per-name and per-date search criteria.
	/// ctx.Staff.Name = "AB";
	/// ctx.Staff.FromDate = new DateTime(0);
	/// 
	/// //Getting StaffSearch object and setting search condition limiting 
	/// //search results to be within previously initialized search criteria.
	/// StaffSearch search = ctx.Staff.GetSearchObject();
	/// 
	/// //Checking how many staff records retrieved using previously 
	/// //initialized search condition.
	/// int count = search.GetStaffCount();
	/// Console.WriteLine("Staff: total {0} found", count);
	/// 
	/// //Getting the list of first 100 staff records using search condition limiting
	/// //search results to be within previously initialized search criteria.
	/// StaffSearchResultEntry[] resultList = search.GetFirstN(100);
	/// foreach(StaffSearchResultEntry entry in resultList)
	/// {
	///   Console.WriteLine("Staff: {0}", entry.StaffID);
	/// }
	/// 
	/// //Getting the list of 50 staff records starting from the staff which 
	/// //StaffID = 1, in ascending order and including that staff record,
	/// //using search condition limiting search results
	/// //to be within previously initialized search criteria.
	/// resultList = search.GetChunk(50, 1, true, true);
	/// foreach(StaffSearchResultEntry entry in resultList)
	/// {
	///   Console.WriteLine("Staff: {0}", entry.StaffID);
	/// }
	/// </code>
    /// </example>
	/// </summary>
	public class StaffSearch
	{
		#region ------------- Private data --------------

		/// <summary>
		/// Shared with the caller, so the clearing done in the constructor also changes the
		/// caller's criteria object.
		/// </summary>
		private StaffSearchCriteria	m_criteria;
		
        #endregion

		#region ------------- Private/Internal Methods --------------

        /// <summary>
        /// creates a staff search over the given criteria;
        /// a name or position holding disallowed characters is cleared
        /// </summary>
        /// <param name="criteria">staff search criteria</param>
		internal StaffSearch(StaffSearchCriteria criteria)
		{
			m_criteria = criteria;

            // A name holding any of these sequences is replaced by an empty string rather than
            // rejected. The search then runs with an empty name. For example, "A.B" becomes "".
            if (m_criteria.Name.Contains(";") ||
                m_criteria.Name.Contains("--") ||
                m_criteria.Name.Contains("/") ||
                m_criteria.Name.Contains("\\") ||
                m_criteria.Name.Contains(".") ||
                m_criteria.Name.Contains("*"))
            {
                m_criteria.Name = "";
            }

            // Position follows the same rule as name. Each field is cleared on its own, so a bad
            // position leaves a valid name in place.
            if (m_criteria.Position.Contains(";") ||
                m_criteria.Position.Contains("--") ||
                m_criteria.Position.Contains("/") ||
                m_criteria.Position.Contains("\\") ||
                m_criteria.Position.Contains(".") ||
                m_criteria.Position.Contains("*"))
            {
                m_criteria.Position = "";
            }
		}

		#endregion

		#region ------------- Public Methods ------------------

        /// <summary>
        /// returns the number of results in the entire database for the given
        /// criteria
        /// </summary>
        /// <returns>number of staff for the search criteria</returns>
		public int GetStaffCount()
		{
			return Solrovia.GMS_API.Database.Staff.StaffSearch.GetStaffCount(m_criteria);
		}


        /// <summary>
        /// gets the first N results of the the given criteria
        /// </summary>
        /// <param name="howMany">number of records you are limiting for</param>
        /// <returns>returns the ummber required within the given limit</returns>
		public StaffSearchResultEntry[] GetFirstN(int howMany)
		{
			// Pages are requested until howMany entries are collected or the store returns an
			// empty page.
			ArrayList resultSet = new ArrayList();
			// Paging is forward and exclusive, so each page starts after the last id already
			// taken.
			ushort	lastStaffId = 0;
			int	chunkSize = howMany;

			while(true)
			{
				ArrayList list = Solrovia.GMS_API.Database.Staff.StaffSearch.GetStaff(m_criteria, chunkSize, lastStaffId, true, false);

				if(list.Count == 0)
				{
					//No more staff to search
					break;
				}

				// The next page is keyed on the highest id of this page. This relies on forward
				// pages coming back in ascending id order.
				lastStaffId = ((StaffSearchResultEntry)list[list.Count - 1]).StaffID;

				foreach(StaffSearchResultEntry entry in list)
				{
					resultSet.Add(entry);
					// Stops in the middle of a page, so at most howMany entries are returned even
					// when a page holds more.
					if(resultSet.Count == howMany) break;
				}

				if(resultSet.Count == howMany) break;
			}

            return (StaffSearchResultEntry[])resultSet.ToArray(typeof(StaffSearchResultEntry));
		}


        /// <summary>
        /// get a chunk of staff
        /// </summary>
        /// <param name="howMany">maximum records returned</param>
        /// <param name="startFrom">where to start from in the dbase- start id</param>
        /// <param name="bForward">if true return forwards (ascending id)</param>
        /// <param name="bInclusive">if true include item of id in list or not</param>
        /// <returns>returns staff search result set</returns>
		public StaffSearchResultEntry[] GetChunk(int howMany, ushort startFrom, bool bForward, bool bInclusive)
		{
			// Collects up to howMany entries starting at startFrom. The result is always in
			// ascending order, whichever direction is chosen.
			ArrayList resultSet = new ArrayList();
			int	chunkSize = howMany;

			while(true)
			{
				ArrayList list = Solrovia.GMS_API.Database.Staff.StaffSearch.GetStaff(m_criteria, chunkSize, startFrom, bForward, bInclusive);

				if(list.Count == 0)
				{
					//No more staff to search
					break;
				}
	
				// After the first page the boundary id has already been taken, so later pages
				// exclude it. Otherwise it would be returned twice.
				bInclusive = false;
				// Going forward, the next start is the last (largest) id. Going backward it is the
				// first (smallest) id, because pages are read in ascending order.
				if(bForward)
					startFrom = ((StaffSearchResultEntry)list[list.Count - 1]).StaffID;
				else
					startFrom = ((StaffSearchResultEntry)list[0]).StaffID;

				// Backward pages are walked from the end, so the ids nearest startFrom are taken
				// first. With 3 entries the indices run 2, 1, 0.
				int First		= bForward ? 0				: list.Count - 1;
				int End			= bForward ? list.Count		: -1;
				int Increment	= bForward ? 1				: -1;

				for(int i=First; i!=End; i+=Increment)
				{
					StaffSearchResultEntry entry = (StaffSearchResultEntry)list[i];
					resultSet.Add(entry);
					if(resultSet.Count == howMany) break;
				}

				if(resultSet.Count == howMany) break;
			}

			//If results are going reverse direction then reverse the result set so it goes in ascending order
			if(!bForward)
				resultSet.Reverse();

			return (StaffSearchResultEntry[])resultSet.ToArray( typeof(StaffSearchResultEntry) );
		}

		#endregion
	}
}
