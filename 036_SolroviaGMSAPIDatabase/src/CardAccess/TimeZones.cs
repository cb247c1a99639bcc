/*
 * Reads time-zone groups from the tzonegroup table through SqlDataAccess. One method lists every
 * group as a number and name pair, and two load one group's three binary columns, by number or by
 * name, into a Timezone. Each method catches any exception and returns what it had built by then:
 * a possibly empty or partial list, or null.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using Solrovia.GMS_API.AccessControl;

namespace Solrovia.GMS_API.Database.CardAccess
{
	/// <summary>
	/// Summary description for TimeZones.
	/// </summary>
	public sealed class TimeZones : MarshalByRefObject
	{
		private TimeZones()
		{
		}


		/// <summary>
		/// Rows come back ordered by group number, so the list is in ascending group order.
		/// </summary>
		public static ArrayList GetListOfAllTimeZones()
		{
			ArrayList list = new ArrayList();

			try
			{
				SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(CommandType.Text,"select groupno, groupname from tzonegroup order by 1");

				while (sqlDataReader.Read())
				{
					// The group number is read as text and parsed; a value that does not parse
					// throws, and the list returned holds only the rows read before it.
					list.Add(new Passport(int.Parse(sqlDataReader.GetValue(0).ToString()),sqlDataReader.GetValue(1).ToString()));
				} 

				//close the connection
				sqlDataReader.Close();
			}
			catch
			{
			}

			return list;
		}


		public static Timezone GetTimezoneById(int timezoneId)
		{
			Timezone timezone = null;

			try
			{
				// The id is an int, so it goes into the SQL text without quotes.
				SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(CommandType.Text,"select Timezones, Timezones2, Timezones3, groupname from tzonegroup where GroupNo = "+timezoneId);
				try
				{
					// The result of Read is not checked; with no matching row, GetBytes throws and
					// the caught exception leaves the result null.
					sqlDataReader.Read();

					// get the Timezone byte data 
					int arraySize = 44;
					Byte[] time1 = new Byte[arraySize];
					Byte[] time2 = new Byte[arraySize];
					Byte[] time3 = new Byte[arraySize];

					// GetBytes returns how many bytes it copied, so a column holding fewer than
					// arraySize bytes fails the check and null is returned; && stops at the first
					// short column.
					if (sqlDataReader.GetBytes(0,0,time1,0,arraySize) == arraySize &&
						sqlDataReader.GetBytes(1,0,time2,0,arraySize) == arraySize &&
						sqlDataReader.GetBytes(2,0,time3,0,arraySize) == arraySize)
					{	
						// build the timezone
						timezone = new Timezone(time1,time2,time3);
						// Only this lookup selects groupname, so a Timezone from GetTimezoneByName
						// gets no Name.
						timezone.Name = Convert.ToString(sqlDataReader[3]);	
					}
				}
				finally
				{
					//close the connection
					sqlDataReader.Close();
				}
			}
			catch
			{
			}

			return timezone;
		}


		public static Timezone GetTimezoneByName(string timezoneName)
		{
			Timezone timezone = null;

			try
			{
				// A null name is searched as empty, and single quotes are doubled, so it's becomes
				// 'it''s' in the query.
				SqlDataReader sqlDataReader = SqlDataAccess.ExecuteReader(CommandType.Text,"select Timezones, Timezones2, Timezones3 from tzonegroup where GroupName = '"+(timezoneName ?? String.Empty).Replace("'", "''")+"'");
				try
				{
					sqlDataReader.Read();

					// get the Timezone byte data 
					int arraySize = 44;
					Byte[] time1 = new Byte[arraySize];
					Byte[] time2 = new Byte[arraySize];
					Byte[] time3 = new Byte[arraySize];

					if (sqlDataReader.GetBytes(0,0,time1,0,arraySize) == arraySize &&
						sqlDataReader.GetBytes(1,0,time2,0,arraySize) == arraySize &&
						sqlDataReader.GetBytes(2,0,time3,0,arraySize) == arraySize)
					{	
						// build the time zone
						timezone = new Timezone(time1,time2,time3);
					}
				}
				finally
				{
					//close the connection
					sqlDataReader.Close();
				}
			}
			catch
			{
			}

			return timezone;
		}
	}
}
