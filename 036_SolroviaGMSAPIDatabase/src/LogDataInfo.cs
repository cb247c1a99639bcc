/*
 * Finds the log sequence number for a given date, first from the logsequence table and, when that
 * yields nothing, from the lowest SeqNo in LOGDATA on or after that date.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using Solrovia.GMS_API.Utilities;

namespace Solrovia.GMS_API.Database
{
	public sealed class LogDataInfo
	{
		public static int GetTodayLogSeqNo(uint date)
		{
			int seqNo = 0;
			StringBuilder sqlsb = new StringBuilder();
			using (SqlConnection conn = Connection.GetConnection())
			{
				try
				{
					sqlsb.AppendFormat("select * from logsequence where ymd = '{0}'", date);
					SqlDataReader dr = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sqlsb.ToString());
					if(dr.Read()) // we find it
					{
						// The sequence is taken from the second column of the first matching row.
						seqNo = (Int32)dr.GetValue(1);
					}
					dr.Close();
					dr = null;
					// Zero means there was no logsequence row or the row held 0, so the fallback
					// query runs.
					if (seqNo == 0)
					{
						sqlsb.Remove(0, sqlsb.Length);
						sqlsb.AppendFormat("SELECT MIN(SeqNo) FROM LOGDATA WHERE ymd >= {0}", date);
						dr = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sqlsb.ToString());
						if(dr.Read())
						{
							// With no LOGDATA rows MIN returns DBNull, the cast throws, and the
							// catch leaves the result at 0.
							seqNo = (Int32)dr.GetValue(0);
						}
						dr.Close();
						dr = null;
					}
				}
				catch(Exception e)
				{
					// Errors are only traced, so 0 is also the answer on failure.
					GmsAppDatabaseTrace.trace(e.ToString());
				}
				finally
				{
					conn.Close();
				}
			}
			return seqNo;		
		}
	}
}
