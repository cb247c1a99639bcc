/*
 * Holds one saved alarm acknowledgment response (ID, source type, transaction type, response text
 * and author) and persists it with stored procedures. Constructors take the ID from a link node or
 * an int and load the row immediately; the int-only one reports -1 when no row matched. Create and
 * Update share one create-update procedure and one parameter helper; Create then names the object
 * after its parent collection and links it into that collection's tree. Every data method opens
 * its own connection and routes errors to the application's exception handler, rethrowing only
 * when Handle returns true. Create also clears a flag that makes the next properties dialog open
 * in non-edit mode.
 */
using System;
using System.Data;
using System.Windows;
using System.Text;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.IO;
using TelmeVan.Access.Common;
using TelmeVan.Access.Devices.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Alarm acknowledgment saved responses object
    /// </summary>
    public class AlarmAckSavedResponse : AccessBO
    {
        #region Fields and Properties

        /// <summary>
        /// -1 means no stored row. Read overwrites it from the AlarmAckResponse_ID column, and the
        /// int-only constructor restores -1 when nothing was found.
        /// </summary>
        private int _nAlarmAckSavedResponseID = -1;
        public int AlarmAckSavedResponseID
        {
            get { return _nAlarmAckSavedResponseID; }
        }

        /// <summary>
        /// Both type fields default to 7 until a row is loaded. They are written as SmallInt, so
        /// they must stay within -32768 to 32767.
        /// </summary>
        private int _nSourceType = 7;
        public int SourceType
        {
            get { return _nSourceType; }
            set { _nSourceType = value; }
        }

        private int _nTransactionType = 7;
        public int TransactionType
        {
            get { return _nTransactionType; }
            set { _nTransactionType = value; }
        }

        private string _strResponseText = string.Empty;
        public string ResponseText
        {
            get { return _strResponseText; }
            set { _strResponseText = value; }
        }

        private Guid _guidAuthorUserID = Guid.Empty;
        public Guid Author
        {
            get
            {
                // Lazy fill: the first read of an empty author stores the current user's ID, and
                // later reads return that stored value even if the current user changes.
                if (_guidAuthorUserID == Guid.Empty)
                {
                    _guidAuthorUserID = CurrentIDentity.UserId;
                }

                return _guidAuthorUserID;
            }
            set { _guidAuthorUserID = value; }
        }

        /// <summary>
        /// True except between Create and the next GetPropertiesDialog call, which passes it on and
        /// then resets it.
        /// </summary>
        private bool isEditMode = true; 

        #endregion Fields and Properties

        #region Constructor

        /// <summary>
        /// Constructor for AlarmAckSavedResponse BO instance.
        /// </summary>
        /// <param name="linkNode">Link node.</param>
        public AlarmAckSavedResponse(LinkNode linkNode)
            : base(linkNode)
        {
            // The link node's Id must be stored before Read, since Read queries by this field.
            _nAlarmAckSavedResponseID = linkNode.Id;
            Read();
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="nAlarmAckResponseID">Alarmack Response id.</param>
        public AlarmAckSavedResponse(int nAlarmAckResponseID)
            : base(nAlarmAckResponseID, null)
        {
            _nAlarmAckSavedResponseID = nAlarmAckResponseID;
            // The timestamp is preset to a known default, and if Read leaves it unchanged the
            // record is taken as absent. For example, ID 55 with no row yields
            // AlarmAckSavedResponseID -1 afterwards.
            Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
            Read();
            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
            {
                _nAlarmAckSavedResponseID = -1;
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="nAlarmAckResponseID">Alarmack Response id.</param>
        /// <param name="parent">Reference to parent object.</param>
        public AlarmAckSavedResponse(int nAlarmAckResponseID, object parent)
            : base(nAlarmAckResponseID, parent)
        {
            _nAlarmAckSavedResponseID = nAlarmAckResponseID;
            // The ID is set first because it is the key for every stored procedure this object
            // calls.
            ReadCreateIfAbsent();
        }

        #endregion Constructor

        #region CRUD

        /// <summary>
        /// Create sql object for AlarmAckSavedResponse BO instance.
        /// </summary>
        override public void Create()
        {
            try
            {
                SqlCommand sqlCmdAlarmAckResponseCreate = null;
                // Makes the dialog opened right after creation come up in non-edit mode.
                isEditMode = false;

                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlCmdAlarmAckResponseCreate = new SqlCommand("ID_AlarmAckResponseCreateUpdate", sqlConn);
                    sqlCmdAlarmAckResponseCreate.CommandType = CommandType.StoredProcedure;
                    AddCreateUpdateParameters(sqlCmdAlarmAckResponseCreate);
                    sqlConn.Open();
                    sqlCmdAlarmAckResponseCreate.ExecuteNonQuery();
                }
                // A parent that is not an AccessBOCollection throws here after the row is saved;
                // the general catch turns this into a CreateDataException. With child name
                // "Response" and ID 8 the name becomes "Response (ID: 8)".
                string childName = ((AccessBOCollection)Parent).ChildName;
                Name = childName + " (ID: " + _nAlarmAckSavedResponseID.ToString() + ")";
                Description = Constant.Description + childName;
                // Base Create sees the new Name and Description, and the tree link is added only
                // after it succeeds.
                base.Create();
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Standard, false);
            }
            catch (CreateDataException de)
            {
                // A CreateDataException that the handler does not ask to rethrow is swallowed, so
                // Create returns normally.
                if (AppContext.One.ExHandler.Handle(de))
                {
                    throw;
                }
            }
            catch (Exception e)
            {
                // The original error is traced before it is wrapped, so the trace keeps its own
                // type and stack.
                e.WriteToTrace();
                CreateDataException dataException = new CreateDataException(e, Constant.ExceptionFailAccessBoCreate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        /// <summary>
        /// Read sql object for AlarmAckSavedResponse BO instance.
        /// </summary>
        override public void Read()
        {
            try
            {
                SqlCommand sqlCmdAlarmAckResponseRead = null;
                SqlParameter sqlParam = null;

                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlCmdAlarmAckResponseRead = new SqlCommand("ID_AlarmAckResponseRead", sqlConn);
                    sqlCmdAlarmAckResponseRead.CommandType = CommandType.StoredProcedure;

                    sqlParam = new SqlParameter("@AlarmAckResponse_ID", SqlDbType.Int);
                    sqlParam.SetInt(_nAlarmAckSavedResponseID);
                    sqlCmdAlarmAckResponseRead.Parameters.Add(sqlParam);

                    sqlConn.Open();

                    using (SqlDataReader reader = sqlCmdAlarmAckResponseRead.ExecuteReader())
                    {
                        // Reads at most one row. When none is returned, the fields and base state
                        // are left as they were.
                        if (reader.Read())
                        {
                            _nAlarmAckSavedResponseID = SqlParamHelper.GetInt(reader["AlarmAckResponse_ID"]);
                            _nSourceType = SqlParamHelper.GetInt(reader["SourceType_ID"]);
                            _nTransactionType = SqlParamHelper.GetInt(reader["TransactionType_ID"]);
                            _strResponseText = SqlParamHelper.GetString(reader["ResponseData"]);

                            base.Read();
                        }
                    }
                }
            }
            catch (ReadDataException de)
            {
                if (AppContext.One.ExHandler.Handle(de))
                {
                    throw;
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                ReadDataException dataException = new ReadDataException(e, Constant.ExceptionFailAccessBoRead, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        /// <summary>
        /// Update sql object for AlarmAckSavedResponse BO instance.
        /// </summary>
        override public void Update()
        {
            try
            {
                SqlCommand sqlCmdAlarmAckResponseUpdate = null;

                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Same procedure and parameters as Create. The difference lies in Create's
                    // extra naming and tree steps.
                    sqlCmdAlarmAckResponseUpdate = new SqlCommand("ID_AlarmAckResponseCreateUpdate", sqlConn);
                    sqlCmdAlarmAckResponseUpdate.CommandType = CommandType.StoredProcedure;
                    AddCreateUpdateParameters(sqlCmdAlarmAckResponseUpdate);
                    sqlConn.Open();
                    sqlCmdAlarmAckResponseUpdate.ExecuteNonQuery();
                }
                base.Update();
            }
            catch (UpdateDataException de)
            {
                if (AppContext.One.ExHandler.Handle(de))
                {
                    throw;
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                UpdateDataException dataException = new UpdateDataException(e, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        /// <summary>
        /// Delete sql object for AlarmAckSavedResponse BO instance.
        /// </summary>
        override public void Delete()
        {
            try
            {
                SqlCommand sqlCmdAlarmAckResponseDelete = null;
                SqlParameter sqlParam = null;

                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlCmdAlarmAckResponseDelete = new SqlCommand("ID_AlarmAckResponseDelete", sqlConn);
                    sqlCmdAlarmAckResponseDelete.CommandType = CommandType.StoredProcedure;

                    sqlParam = new SqlParameter("@AlarmAckResponse_ID", SqlDbType.Int);
                    sqlParam.SetInt(_nAlarmAckSavedResponseID);
                    sqlCmdAlarmAckResponseDelete.Parameters.Add(sqlParam);

                    sqlConn.Open();
                    sqlCmdAlarmAckResponseDelete.ExecuteNonQuery();
                }
                // Called only if the delete procedure did not throw. The object keeps its ID
                // afterwards.
                base.Delete();
            }
            catch (IDDataException id)
            {
                // IDDataException is passed through unwrapped, while any other failure is wrapped
                // as DeleteDataException below.
                if (AppContext.One.ExHandler.Handle(id))
                {
                    throw;
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                DeleteDataException dataException = new DeleteDataException(e, Constant.ExceptionFailAccessBoDelete, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        #endregion CRUD

        #region Dialog

        /// <summary>
        /// Launch the properties dialog.
        /// </summary>
        /// <returns>Properties dialog.</returns>
        override public PropertiesBase GetPropertiesDialog()
        {
            // The flag is passed in before being reset to true, so only one dialog sees the
            // non-edit value.
            AlarmAckSavedResponseProperties propertiesResponse = new AlarmAckSavedResponseProperties(this, isEditMode);
            isEditMode = true;
            return propertiesResponse;
        }

        #endregion Dialog

        #region Utility

        /// <summary>
        /// Format the object name property.
        /// </summary>
        /// <returns>String containing formatted name.</returns>
        public override string ToString()
        {
            return Name;
        }

        /// <summary>
        /// Adds Parameter to the SQL command.
        /// </summary>
        /// <param name="sqlCmd">SQL command.</param>
        private void AddCreateUpdateParameters(SqlCommand sqlCmd)
        {
            SqlParameter sqlParam;

            // The ID goes to the procedure unchanged, -1 included.
            sqlParam = new SqlParameter("@AlarmAckResponse_ID", SqlDbType.Int);
            sqlParam.SetInt(_nAlarmAckSavedResponseID);
            sqlCmd.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@SourceType_ID", SqlDbType.SmallInt);
            sqlParam.SetInt(_nSourceType);
            sqlCmd.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@TransactionType_ID", SqlDbType.SmallInt);
            sqlParam.SetInt(_nTransactionType);
            sqlCmd.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@ResponseData", SqlDbType.NVarChar);
            sqlParam.SetString(_strResponseText);
            sqlCmd.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
            // Author is read here, so an empty author becomes the current user's ID before the row
            // is written.
            sqlParam.Value = Author;
            sqlCmd.Parameters.Add(sqlParam);
        }

        #endregion Utility
    }
}
