/*
 * Searches key holder contacts in SITECONTACT and counts them. Both public queries build their
 * WHERE text through Make_SQL_WHERE_String and bind @name and @position through
 * Make_SQL_WHERE_Parameters, so those two helpers must stay in step. Rows are keyed by a padded
 * text form of site, area and contact, and that key drives ordering and paging. GetKeyHolders can
 * start from a given key in either direction and hands back rows in ascending key order. Site
 * range partitioning can be turned into an extra OR'ed clause for the count query.
 */
using System;
using System.Diagnostics;
using System.Collections;
using System.Data.SqlClient;
using System.Text;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.KeyHolderSearch;
using Solrovia.GMS_API.Partitioning;

namespace Solrovia.GMS_API.Database.KeyHolders
{
	public sealed class KeyHolderSearch
	{
		// This class only exposes the search functionality
		private KeyHolderSearch()
		{
		}

		#region private methods

		/// <summary>
		/// Conditions are joined with " and ", and bComma records whether one has already been
		/// written. A site of 65535, or an area or contact of 255, means no filter on that column.
		/// The final clause is always appended, so the result is never empty.
		/// </summary>
		private static string Make_SQL_WHERE_String( KeyHolderSearchCriteria criteria, int howMany, KeyHolderUniqueID fromId, bool bAsc, bool bInclusive)
		{
			StringBuilder sqlsb = new StringBuilder();
			bool bComma = false;
			if (criteria.KeyHolderID != null)
			{					
				if (criteria.KeyHolderID.SiteReference.SiteID != 65535)
				{
					if (bComma) sqlsb.Append(" and ");
					else bComma = true;
					sqlsb.Append("RtuNo = ");
					sqlsb.AppendFormat("{0}", criteria.KeyHolderID.SiteReference.SiteID.ToString());

				}
				if (criteria.KeyHolderID.SiteReference.AreaID != 255)
				{
					if (bComma) sqlsb.Append(" and ");
					else bComma = true;
					sqlsb.Append("AreaNo = ");
					sqlsb.AppendFormat("{0}", criteria.KeyHolderID.SiteReference.AreaID.ToString());

				}
				if (criteria.KeyHolderID.ContactNo != 255)
				{
					if (bComma) sqlsb.Append(" and ");
					else bComma = true;
					sqlsb.Append("ContactNo = ");
					sqlsb.AppendFormat("{0}", criteria.KeyHolderID.ContactNo.ToString());
				}
			}
			if (criteria.Name != String.Empty)
			{
				if (bComma) sqlsb.Append(" and ");
				else bComma = true;
				// Only the placeholder goes into the text; the value, including any wildcards, is
				// supplied as @name by Make_SQL_WHERE_Parameters.
				sqlsb.Append("Name like @name");
			}

			if (criteria.Position != String.Empty)
			{
				if (bComma) sqlsb.Append(" and ");
				else bComma = true;
				sqlsb.Append("Position like @position");
			}

			if (fromId != null)
			{
				if (bComma) sqlsb.Append(" and ");
				
				// The key is built from five, three and three zero-padded digits, so site 12, area
				// 3, contact 7 gives "00012/003/007", and string comparison then follows numeric
				// order.
				sqlsb.Append("(right('00000'+cast(RtuNo as varchar),5)+'/'+right('000'+cast(AreaNo as varchar),3)+'/'+right('000'+cast(ContactNo as varchar),3)) ");
				bComma = true;
				// Ascending paging takes keys above fromId and descending paging takes keys below
				// it. bInclusive turns the comparison into >= or <= so that fromId itself is
				// included.
				if (bAsc) sqlsb.Append(">");
				else sqlsb.Append("<");

				if (bInclusive) sqlsb.Append("=");
				sqlsb.AppendFormat(" '{0}'",  fromId.SiteReference.SiteID.ToString("D5") + "/" + fromId.SiteReference.AreaID.ToString("D3") + "/" + fromId.ContactNo.ToString("D3"));
			}

			if (bComma) 
				sqlsb.Append(" and ");

			// Drops contacts whose name, position, phone and address columns concatenate to an
			// empty string.
			sqlsb.Append("(Name + Position + Phone + HomePhone + MobilePhone + Street + Town + State + Zip <> '')");

			return sqlsb.ToString();
		}

		private static SqlParameter[] Make_SQL_WHERE_Parameters(KeyHolderSearchCriteria criteria)
		{
			ArrayList parameters = new ArrayList();
			if (criteria.Name != String.Empty)
				parameters.Add(new SqlParameter("@name", (object)criteria.Name ?? string.Empty));
			if (criteria.Position != String.Empty)
				parameters.Add(new SqlParameter("@position", (object)criteria.Position ?? string.Empty));
			return (SqlParameter[])parameters.ToArray(typeof(SqlParameter));
		}

		/// <summary>
		/// Doubles each apostrophe for use inside a SQL literal, so "O'Brien" becomes "O''Brien".
		/// After each insert the index steps past both quotes, so the new one is not doubled again.
		/// </summary>
		private static string substituteSingleQuote(string str)
		{
			int positionOfApostrophe =0;
			while (positionOfApostrophe < str.Length)
			{
				if (str[positionOfApostrophe] == '\'')
				{
					string newStr ;
					newStr = str.Substring(0, positionOfApostrophe);
					newStr += "'";
					newStr += str.Substring(positionOfApostrophe);

					str = newStr;
					positionOfApostrophe++;
				}
				positionOfApostrophe++;
			}
			return str;
		}
		#endregion

		/// <summary>
		/// A howMany of 0 returns every match; any other value adds top N. ExtraWhereClause is
		/// appended verbatim after AND, so it must be valid SQL over SITECONTACT columns.
		/// </summary>
		public static ArrayList GetKeyHolders(KeyHolderSearchCriteria criteria, int howMany, KeyHolderUniqueID fromId, bool bAsc, bool bInclusive, string ExtraWhereClause)
		{
			StringBuilder sqlsb = new StringBuilder();

			ArrayList list = new ArrayList();

			if (howMany == 0)
				sqlsb.Append("select ");
			else
				sqlsb.AppendFormat("select top {0} ", howMany);

			sqlsb.Append("right('00000'+cast(RtuNo as varchar),5)+'/'+right('000'+cast(AreaNo as varchar),3)+'/'+right('000'+cast(ContactNo as varchar),3) as i, RtuNo, AreaNo, ContactNo, Name, Position FROM SITECONTACT");

			StringBuilder whereClause = new StringBuilder(Make_SQL_WHERE_String(criteria, howMany, fromId, bAsc, bInclusive));
			if (ExtraWhereClause != null && ExtraWhereClause != "")
			{
				if (whereClause.Length > 0)
					whereClause.Append(" AND ");
				whereClause.Append(ExtraWhereClause);
			}

			if (whereClause.Length > 0)
			{
				sqlsb.Append(" WHERE ");
				sqlsb.Append(whereClause);
			}

			// Paging backwards: with bAsc false and howMany 10, the ten keys just below fromId are
			// read nearest first. They are reversed at the end, so the caller gets them in
			// ascending order.
			if (bAsc)
				sqlsb.Append("\norder by i");
			else
				sqlsb.Append("\norder by i desc");


			Trace.WriteLine( "GetKeyHolders() query:" + sqlsb.ToString());

			using (SqlConnection conn = Connection.GetConnection())
			{
				try
				{
					SqlDataReader dr;
					try
					{
						// A failed execute is traced and rethrown. The outer catch then replaces
						// any exception with an ApplicationException carrying a fixed message.
						dr = SqlDataAccess.ExecuteReader(conn, System.Data.CommandType.Text, sqlsb.ToString(), Make_SQL_WHERE_Parameters(criteria));
					}
					catch(Exception e)
					{
						Utilities.GmsAppDatabaseTrace.trace("Failed ExecuteReader in GetKeyHolders()" + e.ToString());
						throw e;
					}
					while (dr.Read()) 
					{
						// The id text is rebuilt from the raw numbers without padding, e.g.
						// "12/3/7", not from the padded column i.
						KeyHolderUniqueID kId = new KeyHolderUniqueID(dr.GetValue(1).ToString() + "/" + dr.GetValue(2).ToString() + "/" + dr.GetValue(3).ToString());
						string cName = dr.GetValue(4).ToString();
						string cPos = dr.GetValue(5).ToString();
						KeyHolderSearchResultEntry sre = new KeyHolderSearchResultEntry(kId, cName, cPos);
						list.Add(sre);
					}
					dr.Close();
				}
				catch( Exception e )
				{
					throw new ApplicationException( "Failed KeyHolderSearch operation. Is GMS DB on-line? Contact system administrator immediately." );
				}
				finally
				{
					conn.Close();
				}
			}

			if (bAsc == false && list.Count>0)
				list.Reverse( );
			return list;
		}

		public static string CreateWhereClauseForSiteRangePartitioning(PartitioningInfo PartngInfo)
		{
			//Create where clause for DB query
			StringBuilder tmpStrBuilder = new StringBuilder();
			//if site constraint present
			if(PartngInfo.SitesConstraint)
			{
				// Each range becomes "(RtuNo between s and e) OR", and the Remove strips the last
				// " OR". Ranges 1-10 and 20-30 give " ((RtuNo between 1 and 10) OR(RtuNo between
				// 20 and 30) )". Without a site constraint the result is empty.
				tmpStrBuilder.Append(" (");
				//maintain all site cummulatively in SQL query
				for(int namedIdx=0; namedIdx<PartngInfo.SiteRanges.Length; namedIdx++)
				{
					tmpStrBuilder.Append("(RtuNo between "	+
										 (PartngInfo.SiteRanges[namedIdx].start.ToString()) + 
											" and " + (PartngInfo.SiteRanges[namedIdx].end.ToString()) + ") OR");
				}
				tmpStrBuilder.Remove(tmpStrBuilder.Length-3, 3);
				tmpStrBuilder.Append(" )");
			}
			return tmpStrBuilder.ToString();
		}

		/// <summary>
		/// Counts with the same criteria as GetKeyHolders but with no start key and no row limit.
		/// There is no extra clause parameter here, and a null PartngInfo skips partitioning.
		/// </summary>
		public static int GetKeyHolderCount(KeyHolderSearchCriteria criteria, PartitioningInfo PartngInfo)
		{
			StringBuilder sqlsb = new StringBuilder();

			sqlsb.Append("select COUNT(*) ");
			sqlsb.Append(" FROM SITECONTACT");
			StringBuilder whereClause = new StringBuilder(Make_SQL_WHERE_String(criteria, 0, null, true, true));

			string strPartnQry;
			if(PartngInfo != null)
			{
				strPartnQry = CreateWhereClauseForSiteRangePartitioning(PartngInfo);
				if(strPartnQry.Length > 0)
				{
					if (whereClause.Length > 0)
						whereClause.Append(" AND ");
					whereClause.Append(strPartnQry);
				}
			}
			if (whereClause.Length > 0)
			{
				sqlsb.Append(" WHERE ");
				sqlsb.Append(whereClause);
			}

			int totalcnt;
			using (SqlConnection conn = Connection.GetConnection())
			{
				try
				{
					try
					{
						using (SqlCommand cmd = new SqlCommand(sqlsb.ToString(), conn))
						{
							cmd.CommandType = System.Data.CommandType.Text;
							cmd.Parameters.AddRange(Make_SQL_WHERE_Parameters(criteria));
							// COUNT(*) comes back as an int, so the cast matches. Exceptions
							// propagate after tracing, since there is no outer catch.
							totalcnt = (int)cmd.ExecuteScalar();
						}
					}
					catch(Exception e)
					{
						Utilities.GmsAppDatabaseTrace.trace("Failed ExecuteScalar in GetKeyHolderCount()" + e.ToString());
						throw e;
					}
				}
				finally
				{
					conn.Close();
				}
			}
			Trace.WriteLine( "GetKeyHolderCount() query:" + sqlsb.ToString()  +"  returned "+ totalcnt +" records.");

			return totalcnt;
		}
	}
}
