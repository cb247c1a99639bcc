/*
 * Builds and runs SQL queries against the STAFFS table. Make_SQL_WHERE_String turns a
 * StaffSearchCriteria into AND-joined conditions, with each non-empty text field matched by LIKE
 * after substituteSingleQuote doubles its quotes, plus an optional StaffId bound for paging.
 * GetStaff and GetStaffCount share that clause, so a count matches the rows a page draws from.
 * GetStaff returns summary rows in ascending id order, while GetStaffInfo loads one full record by
 * column position. Reader failures in GetStaff and GetStaffInfo are traced and rethrown as
 * ApplicationException.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Text;
using System.Collections;



using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Utilities;

namespace Solrovia.GMS_API.Database.Staff
{
	/// <summary>
	/// Staff Search class
	/// </summary>
	public sealed class StaffSearch
	{
		/// <summary>
		/// default private constructor to disable instance creation
		/// </summary>
		private StaffSearch()
		{
		}

		/// <summary>
		/// makes only "where..." string to be appended for further processing
		/// </summary>
		/// <param name="criteria"></param>
		/// <param name="howMany"></param>
		/// <param name="fromId"></param>
		/// <param name="bAsc"></param>
		/// <param name="bInclusive"></param>
		/// <returns></returns>
		private static string Make_SQL_WHERE_String(StaffSearchCriteria criteria, int howMany, UInt16 fromId, bool bAsc, bool bInclusive)
		{
			// bDoAND records whether a condition has been written yet, so " and " is placed only
			// between conditions.
			StringBuilder where = new StringBuilder();
			bool bDoAND = false;
			// A StaffID of zero means no id filter.
			if (criteria.StaffID != 0)
			{
                
                if (bDoAND)
                {
                    where.Append(" and ");
                }   
                else 
                {
                    bDoAND = true;  
                }   

                where.Append("StaffId = ");
                where.AppendFormat("{0}", criteria.StaffID.ToString());
					
			}

			string Name;
			// Values go into LIKE unchanged apart from quote doubling, so any % or _ the caller
			// supplies acts as a wildcard; without them the match is exact.
			if (criteria.Name != String.Empty)
			{
				Name = substituteSingleQuote(criteria.Name);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("Name like '{0}'", Name);
			}

			string Position;
			if (criteria.Position != String.Empty)
			{
				Position = substituteSingleQuote(criteria.Position);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("Position like '{0}'", Position);
			}

			string VoiceCode;
			if (criteria.VerificationCode != String.Empty)
			{
				VoiceCode = substituteSingleQuote(criteria.VerificationCode);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("VoiceCode like '{0}'", VoiceCode);
			}

			string Phone;
			if (criteria.BusinessPhone != String.Empty)
			{
				Phone = substituteSingleQuote(criteria.BusinessPhone);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("Phone like '{0}'", Phone);
			}

			string Street;
			if (criteria.Street != String.Empty)
			{
				Street = substituteSingleQuote(criteria.Street);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("Street like '{0}'", Street);
			}

			string Town;
			if (criteria.City != String.Empty)
			{
				Town = substituteSingleQuote(criteria.City);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("Town like '{0}'", Town);
			}

			string State;
			if (criteria.State != String.Empty)
			{
				State = substituteSingleQuote(criteria.State);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("State like '{0}'", State);
			}

			string Zip;
			if (criteria.ZIP != String.Empty)
			{
				Zip = substituteSingleQuote(criteria.ZIP);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("Zip like '{0}'", Zip);
			}

			string HomePhone;
			if (criteria.HomePhone != String.Empty)
			{
				HomePhone = substituteSingleQuote(criteria.HomePhone);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("HomePhone like '{0}'", HomePhone);
			}

			string MobilePhone;
			if (criteria.MobilePhone != String.Empty)
			{
				MobilePhone = substituteSingleQuote(criteria.MobilePhone);
				if (bDoAND)
				{
					where.Append(" and ");
				}
				else 
				{
					bDoAND = true;	
				}	
				where.AppendFormat("MobilePhone like '{0}'", MobilePhone);
			}

			// Paging bound: fromId 50 with bAsc true and bInclusive false gives "StaffId > '50'";
			// bAsc false with bInclusive true gives "StaffId <= '50'". A fromId of zero adds no
			// bound.
			if (fromId > 0)
			{
				if (bDoAND)
				{
					where.Append(" and ");
				}
				where.Append("StaffId ");
				bDoAND = true;

				// Query by Id
				if (bAsc)
					where.Append (">");
				else
					where.Append ("<");

				if (bInclusive)
					where.Append ("=");

				where.AppendFormat(" '{0}'", fromId);
			}

			// Empty when no criteria are set, in which case callers leave out the WHERE keyword.
			return where.ToString();
		}

		/// <summary>
		/// Doubles each single quote in the string for use inside a quoted SQL literal.
		/// </summary>
		private static string substituteSingleQuote(string str)
		{
			//extend the string if it has any single quotes to escape them
			for (int i=0; i<str.Length; i++)
			{
				if (str[i]=='\'')
				{
					string tmp = str.Substring(0,i);
					tmp += "'";
					tmp += str.Substring(i);
					str = tmp;
					// Skips past the pair just formed: for "a'b" the quote at index 1 becomes
					// "a''b", i moves to 2 and the loop to 3; without this step the original
					// quote, now at index 2, would be found again on every pass and the loop would
					// never end.
					i++;
				}
			}
			return str;
		}


		/// <summary>
		/// Returns up to howMany StaffSearchResultEntry items, ascending by StaffId.
		/// </summary>
		public static ArrayList GetStaff(StaffSearchCriteria criteria, int howMany, UInt16 fromId, bool bAsc, bool bInclusive)
		{
			StringBuilder sqlBuffer = new StringBuilder();
			ArrayList staff = new ArrayList();

			// A howMany of zero drops TOP and returns every matching row.
			if (howMany == 0)		//read all available
				sqlBuffer.Append("select ");
			else
				sqlBuffer.AppendFormat("select top {0} ",howMany);

			sqlBuffer.Append("StaffId, Name, Position, Phone FROM STAFFS");

			StringBuilder whereBuffer = new StringBuilder(Make_SQL_WHERE_String(criteria, howMany, fromId, bAsc, bInclusive));
			if (whereBuffer.Length != 0)
			{
				sqlBuffer.Append(" WHERE ");
				sqlBuffer.Append(whereBuffer);
			}
			//Order By Id to easy comparison
			if (bAsc)
				sqlBuffer.Append("\norder by StaffId");
			else
				sqlBuffer.Append("\norder by StaffId desc");

            Trace.WriteLine("GetStaff() query:" + sqlBuffer.ToString());
			using (SqlConnection connection = Connection.GetConnection())
			{
				try 
				{
					SqlDataReader dr;
					try
					{
						// The failure is traced here before it reaches the outer catch below.
						dr = SqlDataAccess.ExecuteReader(connection, CommandType.Text, sqlBuffer.ToString());
					}
					catch (Exception excep)
					{
                        GmsAppDatabaseTrace.trace("Failed ExecuteReader in GetStaff()" + excep.ToString());
						throw excep;
					}

					while (dr.Read())
					{
						// The id is converted from text; a value above 65535 throws
						// OverflowException, which the outer catch turns into
						// ApplicationException.
						UInt16 id = Convert.ToUInt16(dr.GetValue(0).ToString());
						String name = dr.GetValue(1).ToString();
						String position = dr.GetValue(2).ToString();
						String phone = dr.GetValue(3).ToString();

						StaffSearchResultEntry entry = new StaffSearchResultEntry(id, name, position, phone);
						staff.Add(entry);
					}
					// close the DataReader
					dr.Close();
				}
				catch (Exception exp)
				{
					// Any failure inside, including a read or conversion error, reaches the caller
					// only as this ApplicationException with a fixed message.
					throw new System.ApplicationException("Failed StaffSearch operation. Is GMS DB on-line? Contact system administrator immediately.");
				}
				finally
				{
					// close the connection
					connection.Close();
				}
			}
			// Puts a descending page back in ascending order, so 49..40 is returned as 40..49.
			if (!bAsc && staff.Count > 0)
				staff.Reverse();
			
			
			
			return staff;
		}

		/// <summary>
		/// Gives number of Staff records that match search criteria
		/// </summary>
		/// <param name="criteria">Same as used by GetStaff()</param>
		public static int GetStaffCount(StaffSearchCriteria criteria)
		{
			StringBuilder sqlBuffer = new StringBuilder();

			sqlBuffer.Append("select COUNT(*) ");

			sqlBuffer.Append(" FROM STAFFS");

			// fromId 0 adds no paging bound, so the count covers every match whatever page is
			// shown.
			StringBuilder whereBuffer = new StringBuilder(Make_SQL_WHERE_String(criteria, 0, 0, true, true));
			if (whereBuffer.Length != 0)
			{
				sqlBuffer.Append(" WHERE ");
				sqlBuffer.Append(whereBuffer);
			}

			int count;
			using (SqlConnection connection = Connection.GetConnection())
			{
				try
				{
					try
					{
						// COUNT(*) comes back as an int; a failure here is traced and rethrown as
						// is, since this method has no catch that wraps it.
						count = (int)SqlDataAccess.ExecuteScalar(connection, CommandType.Text, sqlBuffer.ToString());
					}
					catch (Exception excep)
					{
                        GmsAppDatabaseTrace.trace("Failed ExecuteScalar in GetStaffCount()" + excep.ToString());
						throw excep;
					}
				}
				finally
				{
					// close the connection
					connection.Close();
				}

			}

            Trace.WriteLine("GetStaffCount() query:" + sqlBuffer.ToString() + "  returned " + count + " records.");
			return count;
		}

		/// <summary>
		/// Gets Staff record information
		/// </summary>
		/// <param name="staffID">Staff Id of the staff</param>
		/// <returns>Returns a new instance of StaffInfo class. 
		/// If staff with given id is not found return null</returns>
		public static StaffInfo GetStaffInfo(UInt16 staffID)
		{
			// Stays null when no row has the given id.
			StaffInfo staffInfo = null;

			using (SqlConnection connection = Connection.GetConnection())
			{
				try 
				{
					SqlDataReader dr;
					try
					{
						// SELECT * means the fields below are read by ordinal, so they depend on
						// the table's column order: column 1 goes to the constructor, columns 2 to
						// 11 to properties, and column 0 is not read.
						dr = SqlDataAccess.ExecuteReader(connection, CommandType.Text, "SELECT * FROM STAFFS WHERE StaffID = " + staffID.ToString()); 
					}
					catch (Exception excep)
					{
                        GmsAppDatabaseTrace.trace("Failed ExecuteReader in GetStaffInfo()" + excep.ToString());
						throw excep;
					}

					if (dr.Read())
					{

						staffInfo = new StaffInfo(dr.GetValue(1).ToString());
						staffInfo.Name = dr.GetValue(2).ToString();
						staffInfo.Position = dr.GetValue(3).ToString();
						staffInfo.WorkPhone = dr.GetValue(4).ToString();
						staffInfo.HomePhone = dr.GetValue(5).ToString();
						staffInfo.MobilePhone = dr.GetValue(6).ToString();
						staffInfo.VerificationCode = dr.GetValue(7).ToString();
						staffInfo.Street = dr.GetValue(8).ToString();
						staffInfo.City = dr.GetValue(9).ToString();
						staffInfo.State = dr.GetValue(10).ToString();
						staffInfo.ZIP = dr.GetValue(11).ToString();
					}
					// close the DataReader
					dr.Close();
				}
				catch (Exception exp)
				{
					throw new System.ApplicationException("Failed GetStaffInfo operation. Is GMS DB on-line? Contact system administrator immediately.");
				}
				finally
				{
					// close the connection
					connection.Close();
				}
			}

			return staffInfo;
		}
	}


}
