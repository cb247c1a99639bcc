/*
 * Reads and writes rows of the zipcode table, which maps a zip code to a city and state, through a
 * Location object. Each method opens its own connection, runs a parameterised query, traces any
 * exception instead of throwing it, and closes the connection in finally. The two lookups fill in
 * the missing half of a Location passed by reference and report whether a row was found. The
 * update and insert report nothing to the caller.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.Database;
using Solrovia.GMS_API.Utilities;

namespace Solrovia.GMS_API.Database
{
	public sealed class LocationDB
	{
		/// <summary>
		/// get the entry from zipcode 
		/// </summary>
		public static bool GetLocationByZipcode(ref Solrovia.GMS_API.AccessControl.Cardholder.Location csz)
		{
			// Succeeds only when a row has this zip; otherwise City and State are left as they
			// were.
			bool success = false;
			StringBuilder sqlsb = new StringBuilder();
			using (SqlConnection conn = Connection.GetConnection())
			{
				try
				{
					sqlsb.Append("select * from zipcode z where z.zip=@zip");
					SqlDataReader dr = SqlDataAccess.ExecuteReader(conn, System.Data.CommandType.Text, sqlsb.ToString(),
						new SqlParameter[] { new SqlParameter("@zip", csz.ZIP ?? string.Empty) });
					// Columns are read by position from select *, so the code relies on the
					// table's zip, city, state column order. Only the first matching row is used.
					if(dr.Read()) // we find it
					{
						csz.City = dr.GetString(1);
						csz.State = dr.GetString(2);
						success = true;
					}
					dr.Close();
					dr = null;
				}
				catch(Exception e)
				{
					GmsAppDatabaseTrace.trace(e.ToString());
				}
				finally
				{
					conn.Close();
				}
			}
			return success;		
		}

		/// <summary>
		/// When several zip codes share the city and state, only the first row returned sets ZIP.
		/// </summary>
		public static bool GetLocationByCityAndState(ref Solrovia.GMS_API.AccessControl.Cardholder.Location csz)
		{
			bool success = false;
			StringBuilder sqlsb = new StringBuilder();
			using (SqlConnection conn = Connection.GetConnection())
			{
				try
				{
					sqlsb.Append("select * from zipcode z where z.city=@city and z.state=@state");
					SqlDataReader dr = SqlDataAccess.ExecuteReader(conn, System.Data.CommandType.Text, sqlsb.ToString(),
						new SqlParameter[] { new SqlParameter("@city", csz.City ?? string.Empty), new SqlParameter("@state", csz.State ?? string.Empty) });
					if(dr.Read()) // we find it
					{
						csz.ZIP = dr.GetString(0);
						success = true;
					}
					dr.Close();
					dr = null;
				}
				catch(Exception e)
				{
					GmsAppDatabaseTrace.trace(e.ToString());
				}
				finally
				{
					conn.Close();
				}
			}
			return success;		
		}

		/// <summary>
		/// If no row has the zip, nothing changes and no error is raised.
		/// </summary>
		public static void UpdateLocationByZipcode(Location csz)
		{
			StringBuilder sqlsb = new StringBuilder();
			using (SqlConnection conn = Connection.GetConnection())
			{
				try
				{
					sqlsb.Append("update zipcode set city = @city, state = @state where zip=@zip");
					using ( SqlCommand cmd = new SqlCommand( sqlsb.ToString() ) )
					{
						cmd.Parameters.AddWithValue("@city", csz.City ?? string.Empty);
						cmd.Parameters.AddWithValue("@state", csz.State ?? string.Empty);
						cmd.Parameters.AddWithValue("@zip", csz.ZIP ?? string.Empty);
						cmd.Connection = conn;
						cmd.ExecuteNonQuery();
						// The connection is closed here and again in finally; closing an already
						// closed SqlConnection has no effect.
						cmd.Connection.Close();
					}
				}
				catch(Exception e)
				{
					GmsAppDatabaseTrace.trace(e.ToString());
				}
				finally
				{
					conn.Close();
				}
			}
		}

		/// <summary>
		/// Whether a duplicate zip is rejected depends on the table's constraints, and a rejection
		/// is only traced.
		/// </summary>
		public static void AddLocation(Location csz)
		{
			StringBuilder sqlsb = new StringBuilder();
			using (SqlConnection conn = Connection.GetConnection())
			{
				try
				{
					sqlsb.Append("insert into zipcode (zip, city, state) values (@zip, @city, @state);");
					using ( SqlCommand cmd = new SqlCommand( sqlsb.ToString() ) )
					{
						cmd.Parameters.AddWithValue("@zip", csz.ZIP ?? string.Empty);
						cmd.Parameters.AddWithValue("@city", csz.City ?? string.Empty);
						cmd.Parameters.AddWithValue("@state", csz.State ?? string.Empty);
						cmd.Connection = conn;
						cmd.ExecuteNonQuery();
						cmd.Connection.Close();
					}
				}
				catch(Exception e)
				{
					GmsAppDatabaseTrace.trace(e.ToString());
				}
				finally
				{
					conn.Close();
				}
			}
		}
	}
}
