/*
 * Holds one holiday record, made of a day mask, a duration and a date keyed by m_Holiday_ID, and
 * keeps it in step with the system database through the stored procedures ID_HolidayCreate,
 * ID_HolidayRead, ID_HolidayUpdate and ID_HolidayDelete. Each CRUD override opens its own
 * connection, runs its procedure and, on success, calls the matching base method. Failures are
 * wrapped in a typed data exception and handed to the application exception handler, which decides
 * whether to rethrow. The isEditMode flag is cleared by Create and consumed by the next
 * GetPropertiesDialog call.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data;

using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    public class Holiday : AccessBO
    {
        private int m_Duration = 0;
        private int m_Holiday_ID = -1;
        /// <summary>
        /// These defaults stay in place until Read finds a row or a caller sets them; m_HolidayType
        /// is the value written and read as the DayMask column.
        /// </summary>
        private int m_HolidayType = 256;
        private DateTime m_Date = DateTime.Now;
        /// <summary>
        /// Stays true except between a Create and the next GetPropertiesDialog call.
        /// </summary>
        private bool isEditMode = true;

        
        /// <summary>
        /// Takes the id from the node and reads it at once; if no row matches, the fields keep
        /// their defaults, because Read assigns them only when a row is returned.
        /// </summary>
        public Holiday(LinkNode linkNode)
            : base(linkNode)
        {
            m_Holiday_ID = linkNode.Id;
            Read();
        }
        
        public Holiday(int Holiday_ID, object Parent)
            : base(Holiday_ID, Parent)
        {
            // The id is assigned before ReadCreateIfAbsent runs, since the Read, Create and other
            // overrides send m_Holiday_ID, which would otherwise still be -1.
            m_Holiday_ID = Holiday_ID;
            ReadCreateIfAbsent();
        }

        public Holiday(int Holiday_ID, int HolidayType, int Duration, DateTime Date, object Parent)
            : base(Holiday_ID, Parent)
        {
            // base.Read is a non-virtual call, so this class's ID_HolidayRead query is not run;
            // the argument values below are what a later Create or Update sends.
            base.Read();
            m_Holiday_ID = Holiday_ID;
            m_HolidayType = HolidayType;
            m_Duration = Duration;
            m_Date = Date;

        }

        /// <summary>
        /// Read-only, so the key is fixed once the object is constructed.
        /// </summary>
        public int Holiday_ID
        {
            get { return m_Holiday_ID; }
        }

        public DateTime Date
        {
            get { return m_Date; }
            set { m_Date = value; }
        }

        public int Duration
        {
            get { return m_Duration; }
            set { m_Duration = value; }
        }

        public int Type
        {
            get { return m_HolidayType; }
            set { m_HolidayType = value; }
        }

        #region CRUD Methods

        /// <summary>
        /// Inserts the row, then names the node, runs the base create and links the node under the
        /// parent collection. If any step fails, the steps already done are not undone.
        /// </summary>
        public override void Create()
        {
            try
            {
                // Cleared here so the next properties dialog is built with false as its edit flag.
                isEditMode = false;
                using (SqlConnection conn = new SqlConnection(
                    AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_HolidayCreate", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@Holiday_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, m_Holiday_ID);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@DayMask", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, m_HolidayType);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Duration", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, m_Duration);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Holiday_Date", SqlDbType.DateTime);
                    param.Value = m_Date;
                    cmd.Parameters.Add(param);

                    conn.Open();
                    cmd.ExecuteNonQuery();
                }

                // Parent must be an AccessBOCollection; otherwise the cast throws after the insert
                // has already run, and the general catch wraps that error. Example: a child name
                // of "Holiday" and id 5 give the name "Holiday(ID: 5)".
                string childName = ((AccessBOCollection)Parent).ChildName;
                Name = childName + "(ID: " + m_Holiday_ID.ToString() + ")";
                Description = Constant.Description + childName;
                base.Create();

                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Location, false);
            }
            catch (CreateDataException createDataException)
            {
                // An exception that is already a CreateDataException is not wrapped again; it is
                // rethrown with its stack only if the handler returns true, otherwise the method
                // returns normally.
                if (AppContext.One.ExHandler.Handle(createDataException))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Any other error is traced and then wrapped, so callers only ever see the typed
                // exception, and only when the handler asks for it.
                ex.WriteToTrace();
                CreateDataException dataException = new CreateDataException(ex,
                    Constant.ExceptionFailAccessBoCreate, GetType().Name);

                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        /// <summary>
        /// Loads the first row returned for m_Holiday_ID; when there is no row, the fields keep
        /// their current values and no error is raised.
        /// </summary>
        public override void Read()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(
                    AppContext.One.Settings.SystemDBConnStr))
                {

                    SqlCommand cmd = new SqlCommand("ID_HolidayRead", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@Holiday_ID",
                        SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, m_Holiday_ID);
                    cmd.Parameters.Add(param);

                    conn.Open();
                    using (SqlDataReader readerObj = cmd.ExecuteReader())
                    {
                        if (readerObj.Read())
                        {
                            m_HolidayType = SqlParamHelper.GetInt(readerObj["DayMask"]);
                            m_Duration = SqlParamHelper.GetInt(readerObj["Duration"]);
                            // Convert.ToDateTime throws on a DBNull date, and that error is
                            // reported through the wrapped ReadDataException path below.
                            m_Date = Convert.ToDateTime(readerObj["Holiday_Date"]);
                        }
                    }
                }
            }
            catch (ReadDataException readDataException)
            {
                // The same handle-then-maybe-rethrow rule as in Create applies, here with
                // ReadDataException.
                if (AppContext.One.ExHandler.Handle(readDataException))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                ReadDataException dataException = new ReadDataException(ex,
                    Constant.ExceptionFailAccessBoRead, GetType().Name);

                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        /// <summary>
        /// Writes all three values for the current id; base.Update runs only after the procedure
        /// has completed without error.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(
                    AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_HolidayUpdate", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@Holiday_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, m_Holiday_ID);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@DayMask", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, m_HolidayType);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Duration", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, m_Duration);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Holiday_Date", SqlDbType.DateTime);
                    param.Value = m_Date;
                    cmd.Parameters.Add(param);

                    conn.Open();
                    cmd.ExecuteNonQuery();
                }

                base.Update();
            }
            catch (UpdateDataException updateDataException)
            {
                // A failure in base.Update that is already an UpdateDataException is passed to the
                // handler unchanged.
                if (AppContext.One.ExHandler.Handle(updateDataException))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                UpdateDataException dataException = new UpdateDataException(ex,
                    Constant.ExceptionFailAccessBoUpdate, GetType().Name);

                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        /// <summary>
        /// Removes the row first, so base.Delete is skipped if the procedure throws.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(
                    AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_HolidayDelete", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@Holiday_ID",
                        SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, m_Holiday_ID);
                    cmd.Parameters.Add(param);

                    conn.Open();
                    cmd.ExecuteNonQuery();
                }

                base.Delete();
            }
            catch (DeleteDataException deleteDataException)
            {
                // Any exception that is not already a DeleteDataException is traced and wrapped
                // below, and the handler's result decides whether Delete throws.
                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                DeleteDataException dataException = new DeleteDataException(ex,
                    Constant.ExceptionFailAccessBoDelete, GetType().Name);

                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        #endregion

        #region Other Methods
        /// <summary>
        /// Builds the properties dialog with the current edit flag.
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            HolidayProperties newDlg = new HolidayProperties(this, isEditMode);
            // Reset right after use, so only the first dialog after a Create receives false; later
            // dialogs always open in edit mode.
            isEditMode = true;
            return newDlg;
        }

        #endregion
    }
}
