/*
 * One interval of a time zone, stored through stored procedures. The node constructor reads an
 * existing row, and the (id, parent) constructor goes through ReadCreateIfAbsent. Create, Update
 * and Delete each run Execute with their own procedure and then the base method. Create and Update
 * send all values, and Delete sends only the id. The time zone id comes from the parent
 * collection. Create clears the edit flag so that the next properties dialog opens as new.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// One of the six intervals of a time zone: a start and end time on the days and holiday types
    /// of its day mask.
    /// </summary>
    public class TimeInterval : AccessBO
    {
        /// <summary>
        /// It is sent as SmallInt, so it has to fit in a short.
        /// </summary>
        private readonly int _intervalId;
        /// <summary>
        /// Dialogs open in edit mode unless Create has just run.
        /// </summary>
        private bool _isEditMode = true;

        public TimeInterval(LinkNode linkNode) : base(linkNode)
        {
            _intervalId = linkNode.Id;
            Read();
        }

        public TimeInterval(int intervalId, object parent) : base(intervalId, parent)
        {
            _intervalId = intervalId;
            ReadCreateIfAbsent();
        }

        public int Interval_ID
        {
            get { return _intervalId; }
        }

        /// <summary>The time zone the interval belongs to.</summary>
        public int TimeZone_ID
        {
            // Parent must be the interval collection, whose Node_ID is the time zone. Any other
            // parent throws InvalidCastException.
            get { return ((AccessBOCollection)Parent).Node_ID; }
        }

        /// <summary>
        /// Midnight today is the default, and it is also what a null database time becomes.
        /// </summary>
        public DateTime StartTime { get; set; } = DateTime.Today;
        public DateTime EndTime { get; set; } = DateTime.Today;
        public int DayMask { get; set; }
        public bool Enable { get; set; }

        public override void Create()
        {
            try
            {
                // This is cleared before the insert, so the first dialog after creation opens as
                // new even if a later step fails.
                _isEditMode = false;
                // The row is inserted before the name, description and tree link are set.
                Execute("ID_TimeIntervalCreate", true);
                string childName = ((AccessBOCollection)Parent).ChildName;
                // For example, child name "Interval" and id 7 give "Interval(ID: 7)".
                Name = childName + "(ID: " + _intervalId + ")";
                Description = Constant.Description + childName;
                // Name and Description are set first, so base.Create sees them.
                base.Create();
                // The interval is linked under its collection's node in the schedule tree.
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Schedule, false);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // The error is wrapped and thrown only if the handler asks. Otherwise Create
                // returns as if it had finished.
                var dataException = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw dataException;
            }
        }

        public override void Read()
        {
            try
            {
                using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var command = new SqlCommand("ID_TimeIntervalRead", connection) { CommandType = CommandType.StoredProcedure };
                    var parameter = new SqlParameter("@Interval_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parameter, _intervalId);
                    command.Parameters.Add(parameter);
                    connection.Open();
                    using (var reader = command.ExecuteReader())
                    {
                        // When no row comes back, the properties keep their current values and
                        // base.Read is skipped.
                        if (reader.Read())
                        {
                            StartTime = reader["StartTime"] == DBNull.Value ? DateTime.Today : Convert.ToDateTime(reader["StartTime"]);
                            EndTime = reader["EndTime"] == DBNull.Value ? DateTime.Today : Convert.ToDateTime(reader["EndTime"]);
                            DayMask = SqlParamHelper.GetInt(reader["DayMask"]);
                            // A null Enable makes Convert.ToBoolean throw InvalidCastException,
                            // which is caught below and wrapped as a ReadDataException.
                            Enable = Convert.ToBoolean(reader["Enable"]);
                            base.Read();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var dataException = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw dataException;
            }
        }

        public override void Update()
        {
            try
            {
                // The database row is written before the base update runs.
                Execute("ID_TimeIntervalUpdate", true);
                base.Update();
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var dataException = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw dataException;
            }
        }

        public override void Delete()
        {
            try
            {
                // Delete passes only the interval id.
                Execute("ID_TimeIntervalDelete", false);
                base.Delete();
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var dataException = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw dataException;
            }
        }

        /// <summary>
        /// Each call opens its own connection and closes it on dispose. withValues adds the time
        /// zone, start, end, day mask and enable flag to the id.
        /// </summary>
        private void Execute(string procedure, bool withValues)
        {
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                var command = new SqlCommand(procedure, connection) { CommandType = CommandType.StoredProcedure };
                var parameter = new SqlParameter("@Interval_ID", SqlDbType.SmallInt);
                SqlParamHelper.SetInt(parameter, _intervalId);
                command.Parameters.Add(parameter);
                if (withValues)
                {
                    parameter = new SqlParameter("@TimeZone_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parameter, TimeZone_ID);
                    command.Parameters.Add(parameter);
                    command.Parameters.Add(new SqlParameter("@StartTime", SqlDbType.DateTime) { Value = StartTime });
                    command.Parameters.Add(new SqlParameter("@EndTime", SqlDbType.DateTime) { Value = EndTime });
                    parameter = new SqlParameter("@DayMask", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parameter, DayMask);
                    command.Parameters.Add(parameter);
                    command.Parameters.Add(new SqlParameter("@Enable", SqlDbType.Bit) { Value = Enable });
                }
                connection.Open();
                command.ExecuteNonQuery();
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog takes the current flag, and then the flag is set back to true, so only
            // the first dialog after Create opens in new mode.
            var dialog = new TimeZoneIntervalProperties(this, _isEditMode);
            _isEditMode = true;
            return dialog;
        }
    }
}
