/*
 * Runs the ID_Statistics stored procedure against the system database and returns its result set
 * as a DataTable. Each call opens a new connection from AppContext.One.Settings and passes the
 * four optional filters plus an imaging flag. SqlDataAdapter then fills the table, and the
 * connection, command and adapter are disposed on the way out.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace TelmeVan.AccessUI
{
    public class StatisticsHelper
    {
        public DataTable GetDataTable(short? siteId, short? controllerId, long? cardholderId, short? acrId)
        {
            DataTable datatable = new DataTable();

            using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                connection.Open();

                using (SqlCommand cmd = new SqlCommand("ID_Statistics", connection))
                {
                    // The long timeout allows for slow statistics queries, since the default is 30
                    // seconds.
                    cmd.CommandTimeout = 900; // 15 minutes
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@siteId", siteId);
                    cmd.Parameters.AddWithValue("@controllerId", controllerId);
                    cmd.Parameters.AddWithValue("@cardholderId", cardholderId);
                    cmd.Parameters.AddWithValue("@acrId", acrId);

                    // @IsImaging is true when either AppContext.One badge flag is set and false
                    // otherwise.
                    if (AppContext.One.IsPremiSysIDBadgePro || AppContext.One.IsPremiSysIDBadgeExpress)
                    {
                        cmd.Parameters.AddWithValue("@IsImaging", true);
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@IsImaging", false);
                    }

                    using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                    {
                        adapter.Fill(datatable);
                    }
                }
            }

            // If the procedure returns no rows, the table comes back empty rather than null.
            return datatable;
        }

    }
}
