/*
 * Holds the intervals of one time zone. Reading calls the interval-read procedure with id -1,
 * keeps only the rows whose TimeZone_ID equals this collection's Node_ID, and builds a
 * TimeInterval for each, with this collection as its parent.
 */
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The intervals of one time zone.
    /// </summary>
    public class TimeIntervalCollection : AccessBOCollection
    {
        public TimeIntervalCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
            // The node constructor reads at once. The constructor below goes through
            // ReadCreateIfAbsent instead.
            Read();
        }

        public TimeIntervalCollection(int timeZoneId, object parent) : base(timeZoneId, parent, null)
        {
            ReadCreateIfAbsent();
        }

        public new TimeInterval this[int index]
        {
            get { return (TimeInterval)List[index]; }
            set { List[index] = value; }
        }

        /// <summary>Loads the intervals of this time zone.</summary>
        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            var command = new SqlCommand("ID_TimeIntervalRead", connection) { CommandType = CommandType.StoredProcedure };
            var parameter = new SqlParameter("@Interval_ID", SqlDbType.SmallInt);
            // The rows for -1 are filtered here by time zone, so only this zone's intervals are
            // kept.
            SqlParamHelper.SetInt(parameter, -1);
            command.Parameters.Add(parameter);
            var ids = new System.Collections.Generic.List<int>();
            // The ids are collected first, and the intervals are built only after the reader is
            // closed, outside the read loop.
            using (var reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    if (SqlParamHelper.GetInt(reader["TimeZone_ID"]) == Node_ID)
                        ids.Add(SqlParamHelper.GetInt(reader["Interval_ID"]));
                }
            }
            foreach (var id in ids)
                Add(new TimeInterval(id, this));
        }
    }
}
