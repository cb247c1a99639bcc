/*
 * Reads site groups from the GMS database: SITEGROUP names each group by number, and SITE_RANGE
 * holds each group's site ranges. Each method opens its own connection through
 * Connection.GetConnection and disposes it, closing its readers before the connection.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using Solrovia.GMS_API.AccessControl;

namespace Solrovia.GMS_API.Database.CardAccess
{
	/// <summary>Site groups (SITEGROUP) with their site ranges (SITE_RANGE).</summary>
	public static class SiteGroups
	{
		public static Dictionary<short, string> GetListOfSiteGroups()
		{
			Dictionary<short, string> groups = new Dictionary<short, string>();
			using (SqlConnection conn = Connection.GetConnection())
			using (SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, "select GroupNo, GroupName from SITEGROUP order by GroupNo"))
			{
				// Rows come in GroupNo order, and the indexer means a repeated GroupNo keeps the
				// last name read instead of throwing.
				while (reader.Read())
					groups[Convert.ToInt16(reader.GetValue(0))] = reader.GetValue(1).ToString();
			}
			return groups;
		}

		/// <summary>The group of that name, its sites written as in SiteGroup ("01,04,08-10"); null when none.</summary>
		public static SiteGroup GetSiteGroup(string name)
		{
			using (SqlConnection conn = Connection.GetConnection())
			{
				object groupNo = SqlDataAccess.ExecuteScalar(conn, CommandType.Text,
					"select GroupNo from SITEGROUP where GroupName = @name", new SqlParameter("@name", name ?? string.Empty));
				// With no group of that name the method returns null, and the range query never
				// runs.
				if (groupNo == null || groupNo == DBNull.Value) return null;

				List<string> ranges = new List<string>();
				using (SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text,
					"select startsite+1, endsite+1 from site_range where sitegroup = @group order by 1", new SqlParameter("@group", groupNo)))
				{
					while (reader.Read())
					{
						string start = reader.GetValue(0).ToString(), end = reader.GetValue(1).ToString();
						// The query adds one to each stored bound and sorts by the first column,
						// so rows (7,9), (0,0) and (3,3) join as "1,4,8-10"; a range whose ends
						// match is written once.
						ranges.Add(start == end ? start : start + "-" + end);
					}
				}
				return new SiteGroup(name, string.Join(",", ranges), Convert.ToUInt16(groupNo));
			}
		}
	}
}
