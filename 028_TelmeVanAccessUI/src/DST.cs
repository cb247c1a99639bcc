/*
 * Holds one daylight saving time period of the schedule tree and moves it to and from the system
 * database through the ID_DST stored procedures. Create, Update and Delete share Execute, which
 * always sends the ID; for create and update it also sends the five period values. Read fills the
 * properties from the first row returned. Every operation traces a failure, wraps it in a data
 * exception and rethrows it only when the application's exception handler says so.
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
    /// A daylight saving time period: its year, location and time format, and the start and end
    /// of the shifted time.
    /// </summary>
    public class DST : AccessBO
    {
        private readonly int _dstId;
        /// <summary>
        /// False only between Create and the next GetPropertiesDialog, so the dialog for a period
        /// that has just been created opens as new rather than as an edit.
        /// </summary>
        private bool _isEditMode = true;

        /// <summary>
        /// The link node constructor reads an existing period, while the ID constructor goes
        /// through ReadCreateIfAbsent instead.
        /// </summary>
        public DST(LinkNode linkNode) : base(linkNode)
        {
            _dstId = linkNode.Id;
            Read();
        }

        public DST(int dstId, object parent) : base(dstId, parent)
        {
            _dstId = dstId;
            ReadCreateIfAbsent();
        }

        public int DST_ID
        {
            get { return _dstId; }
        }

        /// <summary>
        /// These defaults of the current year and today's date stay in place when Read finds no
        /// row.
        /// </summary>
        public int Year { get; set; } = DateTime.Today.Year;
        public int Location_ID { get; set; }
        public int TimeFormat_ID { get; set; }
        public DateTime Start_Date { get; set; } = DateTime.Today;
        public DateTime End_Date { get; set; } = DateTime.Today;

        public override void Create()
        {
            try
            {
                _isEditMode = false;
                // The row is written before the name is built, so a procedure that throws leaves
                // Name and Description as they were.
                Execute("ID_DSTCreate", true);
                // Parent must be an AccessBOCollection, or the cast throws into the catch below.
                string childName = ((AccessBOCollection)Parent).ChildName;
                // For a parent whose ChildName is "DST" and an ID of 7, the name becomes "DST(ID:
                // 7)".
                Name = childName + "(ID: " + _dstId + ")";
                Description = Constant.Description + childName;
                base.Create();
                // Links the new node under the parent collection's link in the schedule tree,
                // after base.Create has run.
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Schedule, false);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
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
                    var command = new SqlCommand("ID_DSTRead", connection) { CommandType = CommandType.StoredProcedure };
                    var parameter = new SqlParameter("@DST_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parameter, _dstId);
                    command.Parameters.Add(parameter);
                    connection.Open();
                    using (var reader = command.ExecuteReader())
                    {
                        // Only the first row is used, and base.Read runs only when a row came
                        // back.
                        if (reader.Read())
                        {
                            Year = SqlParamHelper.GetInt(reader["Year"]);
                            Location_ID = SqlParamHelper.GetInt(reader["Location_ID"]);
                            TimeFormat_ID = SqlParamHelper.GetInt(reader["TimeFormat_ID"]);
                            Start_Date = Convert.ToDateTime(reader["Start_Date"]);
                            End_Date = Convert.ToDateTime(reader["End_Date"]);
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
                Execute("ID_DSTUpdate", true);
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
                // Deletion needs only the ID, so none of the period values are sent.
                Execute("ID_DSTDelete", false);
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

        private void Execute(string procedure, bool withValues)
        {
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                var command = new SqlCommand(procedure, connection) { CommandType = CommandType.StoredProcedure };
                var parameter = new SqlParameter("@DST_ID", SqlDbType.SmallInt);
                SqlParamHelper.SetInt(parameter, _dstId);
                command.Parameters.Add(parameter);
                // Create and Update pass true, so the stored procedure gets the current Year,
                // Location_ID, TimeFormat_ID, Start_Date and End_Date after @DST_ID.
                if (withValues)
                {
                    command.Parameters.Add(new SqlParameter("@Year", SqlDbType.Int) { Value = Year });
                    command.Parameters.Add(new SqlParameter("@Location_ID", SqlDbType.Int) { Value = Location_ID });
                    command.Parameters.Add(new SqlParameter("@TimeFormat_ID", SqlDbType.Int) { Value = TimeFormat_ID });
                    command.Parameters.Add(new SqlParameter("@Start_Date", SqlDbType.DateTime) { Value = Start_Date });
                    command.Parameters.Add(new SqlParameter("@End_Date", SqlDbType.DateTime) { Value = End_Date });
                }
                connection.Open();
                command.ExecuteNonQuery();
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            var dialog = new DSTProperties(this);
            // Hands over the current mode and then resets it, so only the first dialog after
            // Create opens in new mode.
            dialog.IsEditMode = _isEditMode;
            _isEditMode = true;
            return dialog;
        }
    }
}
