/*
 * Lists every time zone of the schedule tree and creates new ones. The node constructor reads at
 * once. Reading calls the time zone procedure with id -1 and builds one TimeZone per row from its
 * id and mode. AddChild takes the next free id from the TimeZone table. Add errors go through the
 * application exception handler.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.Data.SqlClient;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The time zones of the schedule tree.
    /// </summary>
    public class TimeZoneCollection : AccessBOCollection
    {
        public TimeZoneCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        public new TimeZone this[int index]
        {
            get { return (TimeZone)List[index]; }
            set { List[index] = value; }
        }

        /// <summary>Creates a new time zone and adds it to the collection.</summary>
        public override object AddChild()
        {
            TimeZone newTimeZone = null;
            try
            {
                // When -1 comes back, no time zone is built and null is returned.
                int id = FindNextDatabaseID("TimeZone", "TimeZone_ID");
                if (id != -1)
                {
                    newTimeZone = new TimeZone(id, this);
                    Add(newTimeZone);
                }
            }
            catch (IDDataException idEx)
            {
                // The IDDataException is rethrown only when the handler asks. Otherwise null is
                // returned.
                if (AppContext.One.ExHandler.Handle(idEx))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var idOpEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
                if (AppContext.One.ExHandler.Handle(idOpEx))
                    throw idOpEx;
            }
            return newTimeZone;
        }

        /// <summary>Loads every time zone (id -1) with its mode.</summary>
        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            // ExecuteReader needs an open connection, so whoever passes the connection must have
            // opened it.
            var command = new SqlCommand("ID_TimeZoneRead", connection) { CommandType = CommandType.StoredProcedure };
            var parameterId = new SqlParameter("@TimeZone_ID", SqlDbType.SmallInt);
            SqlParamHelper.SetInt(parameterId, -1);
            command.Parameters.Add(parameterId);
            using (SqlDataReader dataReader = command.ExecuteReader())
            {
                while (dataReader.Read())
                {
                    // Each TimeZone is constructed while the reader is still open, with this
                    // collection as its parent.
                    Add(new TimeZone(SqlParamHelper.GetInt(dataReader["TimeZone_ID"]),
                        SqlParamHelper.GetInt(dataReader["TimeZoneMode_ID"]), false, this));
                }
            }
        }
    }
}
