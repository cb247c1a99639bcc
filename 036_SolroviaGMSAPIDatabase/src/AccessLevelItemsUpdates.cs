/*
 * Reads five stored update markers, one from each of five status tables, over one shared
 * connection and hands them back through ref parameters. Each table is handled in turn with the
 * same steps: open a reader, take the first column of the first row if there is one, then close
 * the reader before the next query. Closing each reader first matters because a SqlConnection
 * normally allows only one open reader at a time, and the same connection is reused for every
 * query.
 */
using System.Data;
using System.Data.SqlClient;

using Solrovia.GMS_API;
using Solrovia.GMS_API.AccessControl;

namespace Solrovia.GMS_API.Database
{
    public class AccessLevelItemsUpdates
    {
        
        /// <summary>
        /// Each ref argument keeps its incoming value when its table returns no row, so callers
        /// should pass in their current markers. The first column is parsed from its string form
        /// and cast from int to uint; in an unchecked context a stored -1 becomes 4294967295. Parse
        /// and query failures are not caught here, so they reach the caller after the finally block
        /// closes the connection.
        /// </summary>
        public void Get(ref uint lastGagUpdate, ref uint lastGrgUpdate, ref uint lastFagUpdate, ref uint lastFalUpdate, ref uint lastTimezoneUpdate)
        {
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    

                    SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, "select * from WEBGAGTABLESTAT");
                    if (reader.Read())
                    {
                        lastGagUpdate = (uint)int.Parse(reader.GetValue(0).ToString());
                    }
                    reader.Close();
                    reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, "select * from WEBGRGTABLESTAT");
                    if (reader.Read())
                    {
                        lastGrgUpdate = (uint)int.Parse(reader.GetValue(0).ToString());
                    }
                    reader.Close();
                    reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, "select * from WEBFATTABLESTAT");
                    if (reader.Read())
                    {
                        lastFagUpdate = (uint)int.Parse(reader.GetValue(0).ToString());
                    }
                    reader.Close();
                    reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, "select * from WEBFALTABLESTAT");
                    if (reader.Read())
                    {
                        lastFalUpdate = (uint)int.Parse(reader.GetValue(0).ToString());
                    }
                    reader.Close();
                    reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, "select * from TZONETABLESTAT");
                    if (reader.Read())
                    {
                        lastTimezoneUpdate = (uint)int.Parse(reader.GetValue(0).ToString());
                    }
                    reader.Close();

                

                }
                finally
                {
                    conn.Close();
                }




            }

        }

    }
}
