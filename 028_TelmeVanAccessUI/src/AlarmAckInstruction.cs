/*
 * Holds one alarm acknowledgment instruction (ID, source type, transaction type, instruction text
 * and author) and moves it to and from the database through stored procedures. Each constructor
 * stores the ID and then loads the row at once, either through Read or through the base class's
 * ReadCreateIfAbsent. The int-only constructor resets the ID to -1 when no row is found. Create
 * and Update call the same create-update procedure with parameters built by one helper, then hand
 * over to the base class. Create also names the object after its parent collection and links it
 * under that collection's tree node. Each data method opens its own connection and sends failures
 * to the application's exception handler, rethrowing only when the handler returns true.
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
    /// Alarm acknowledgment instructions object
    /// </summary>
    [Serializable]
    public class AlarmAckInstruction : AccessBO
    {
        #region Fields and Properties

        /// <summary>
        /// -1 marks an object with no stored row. Read replaces it with the stored ID when a row
        /// exists, and the int-only constructor puts it back to -1 when none does.
        /// </summary>
        private int _nAlarmAckInstructionID = -1;
        public int AlarmAckInstructionID
        {
            get { return _nAlarmAckInstructionID; }
        }

        /// <summary>
        /// This and the transaction type below both start at 7 until Read loads a row. Create and
        /// Update send them as SmallInt, so values must fit -32768 to 32767.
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

        private string _strInstructionText = string.Empty;
        public string InstructionText
        {
            get { return _strInstructionText; }
            set { _strInstructionText = value; }
        }

        private Guid _guidAuthorUserID = Guid.Empty;
        public Guid Author
        {
            // An empty author is replaced by the current user's ID on first read and then kept, so
            // the author is fixed at that moment. Setting Guid.Empty makes the next read pick up
            // whoever is current then.
            get
            {
                if (_guidAuthorUserID == Guid.Empty)
                {
                    _guidAuthorUserID = CurrentIDentity.UserId;
                }

                return _guidAuthorUserID;
            }
            set { _guidAuthorUserID = value; }
        }

        /// <summary>
        /// Starts true. Create clears it and GetPropertiesDialog sets it back, so only the first
        /// dialog opened after Create receives false.
        /// </summary>
        private bool isEditMode = true; 

        #endregion Fields and Properties

        #region Constructor

        /// <summary>
        /// Constructor for AlarmAckInstruction BO instance.
        /// </summary>
        /// <param name="linkNode">Link node.</param>
        public AlarmAckInstruction(LinkNode linkNode)
            : base(linkNode)
        {
            // The link node's Id becomes the record key before Read, because Read looks the row up
            // by this field.
            _nAlarmAckInstructionID = linkNode.Id;
            Read();
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="nAlarmAckInstructionID">Alarmack Instruction id.</param>
        public AlarmAckInstruction(int nAlarmAckInstructionID)
            : base(nAlarmAckInstructionID, null)
        {
            _nAlarmAckInstructionID = nAlarmAckInstructionID;
            // The timestamp is set to a known default before Read. If Read leaves it at that
            // default, no row matched and the ID falls back to -1. For example, ID 40 with no
            // stored row gives AlarmAckInstructionID -1.
            Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
            Read();
            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
            {
                _nAlarmAckInstructionID = -1;
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="nAlarmAckInstructionID">Alarmack Instruction id.</param>
        /// <param name="parent">Reference to parent object.</param>
        public AlarmAckInstruction(int nAlarmAckInstructionID, object parent)
            : base(nAlarmAckInstructionID, parent)
        {
            _nAlarmAckInstructionID = nAlarmAckInstructionID;
            // The ID is stored before ReadCreateIfAbsent because it is the key that Read, Create
            // and Delete send to the database.
            ReadCreateIfAbsent();
        }

        #endregion Constructor

        #region CRUD

        /// <summary>
        /// Create sql object for AlarmAckInstruction BO instance.
        /// </summary>
        override public void Create()
        {
            try
            {
                SqlCommand sqlCmdAlarmAckInstructionCreate = null;
                // Cleared so that the next GetPropertiesDialog opens the new object in non-edit
                // mode.
                isEditMode = false;

                // The using block closes the connection before the base class and tree steps run,
                // so those steps do not hold it.
                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlCmdAlarmAckInstructionCreate = new SqlCommand("ID_AlarmAckInstructionCreateUpdate", sqlConn);
                    sqlCmdAlarmAckInstructionCreate.CommandType = CommandType.StoredProcedure;
                    AddCreateUpdateParameters(sqlCmdAlarmAckInstructionCreate);
                    sqlConn.Open();
                    sqlCmdAlarmAckInstructionCreate.ExecuteNonQuery();
                }
                // Parent must be an AccessBOCollection. Any other type throws InvalidCastException
                // after the row is already written, and the general catch wraps it as a
                // CreateDataException. For example, child name "Instruction" and ID 12 give the
                // name "Instruction (ID: 12)".
                string childName = ((AccessBOCollection)Parent).ChildName;
                Name = childName + " (ID: " + _nAlarmAckInstructionID.ToString() + ")";
                Description = Constant.Description + childName;
                // Name and Description are set before base Create runs so that it sees them. Only
                // afterwards is the object linked under the parent collection's node in the
                // standard tree.
                base.Create();
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Standard, false);
            }
            catch (CreateDataException de)
            {
                // A CreateDataException goes to the handler unchanged. If Handle returns false it
                // is swallowed and Create returns as if it had succeeded.
                if (AppContext.One.ExHandler.Handle(de))
                {
                    throw;
                }
            }
            catch (Exception e)
            {
                // Any other error is traced, wrapped with this type's name, and thrown only on the
                // handler's request.
                e.WriteToTrace();
                CreateDataException dataException = new CreateDataException(e, Constant.ExceptionFailAccessBoCreate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dataException))
                {
                    throw dataException;
                }
            }
        }

        /// <summary>
        /// Read sql object for AlarmAckInstruction BO instance.
        /// </summary>
        override public void Read()
        {
            try
            {
                SqlCommand sqlCmdAlarmAckInstructionRead = null;
                SqlParameter sqlParam = null;

                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlCmdAlarmAckInstructionRead = new SqlCommand("ID_AlarmAckInstructionRead", sqlConn);
                    sqlCmdAlarmAckInstructionRead.CommandType = CommandType.StoredProcedure;

                    sqlParam = new SqlParameter("@AlarmAckInstruction_ID", SqlDbType.Int);
                    sqlParam.SetInt(_nAlarmAckInstructionID);
                    sqlCmdAlarmAckInstructionRead.Parameters.Add(sqlParam);

                    sqlConn.Open();

                    using (SqlDataReader reader = sqlCmdAlarmAckInstructionRead.ExecuteReader())
                    {
                        // Only the first row is used. With no row, the fields keep their earlier
                        // values and base.Read is skipped.
                        if (reader.Read())
                        {
                            _nAlarmAckInstructionID = SqlParamHelper.GetInt(reader["AlarmAckInstruction_ID"]);
                            _nSourceType = SqlParamHelper.GetInt(reader["SourceType_ID"]);
                            _nTransactionType = SqlParamHelper.GetInt(reader["TransactionType_ID"]);
                            _strInstructionText = SqlParamHelper.GetString(reader["InstructionData"]);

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
        /// Update sql object for AlarmAckInstruction BO instance.
        /// </summary>
        override public void Update()
        {
            try
            {
                SqlCommand sqlCmdAlarmAckInstructionUpdate = null;

                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Uses the same procedure as Create, but Update leaves the edit flag, Name and
                    // tree link untouched.
                    sqlCmdAlarmAckInstructionUpdate = new SqlCommand("ID_AlarmAckInstructionCreateUpdate", sqlConn);
                    sqlCmdAlarmAckInstructionUpdate.CommandType = CommandType.StoredProcedure;
                    AddCreateUpdateParameters(sqlCmdAlarmAckInstructionUpdate);
                    sqlConn.Open();
                    sqlCmdAlarmAckInstructionUpdate.ExecuteNonQuery();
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
        /// Delete sql object for AlarmAckInstruction BO instance.
        /// </summary>
        override public void Delete()
        {
            try
            {
                SqlCommand sqlCmdAlarmAckInstructionDelete = null;
                SqlParameter sqlParam = null;

                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    sqlCmdAlarmAckInstructionDelete = new SqlCommand("ID_AlarmAckInstructionDelete", sqlConn);
                    sqlCmdAlarmAckInstructionDelete.CommandType = CommandType.StoredProcedure;

                    sqlParam = new SqlParameter("@AlarmAckInstruction_ID", SqlDbType.Int);
                    sqlParam.SetInt(_nAlarmAckInstructionID);
                    sqlCmdAlarmAckInstructionDelete.Parameters.Add(sqlParam);

                    sqlConn.Open();
                    sqlCmdAlarmAckInstructionDelete.ExecuteNonQuery();
                }
                // Runs only after the stored procedure succeeds. The ID field is not reset, so the
                // object still reports its old ID.
                base.Delete();
            }
            catch (IDDataException id)
            {
                // Only an IDDataException reaches the handler unwrapped. Every other error,
                // including one from base.Delete, is wrapped as a DeleteDataException below.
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
            // The current flag is handed to the dialog and then reset, so every later dialog opens
            // in edit mode.
            AlarmAckInstructionProperties propertiesResponse = new AlarmAckInstructionProperties(this, isEditMode);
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

            // The ID is sent as it stands, including -1 for an object that has no stored row.
            sqlParam = new SqlParameter("@AlarmAckInstruction_ID", SqlDbType.Int);
            sqlParam.SetInt(_nAlarmAckInstructionID);
            sqlCmd.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@SourceType_ID", SqlDbType.SmallInt);
            sqlParam.SetInt(_nSourceType);
            sqlCmd.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@TransactionType_ID", SqlDbType.SmallInt);
            sqlParam.SetInt(_nTransactionType);
            sqlCmd.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@InstructionData", SqlDbType.NVarChar);
            sqlParam.SetString(_strInstructionText);
            sqlCmd.Parameters.Add(sqlParam);

            sqlParam = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
            // Reading Author here fills it with the current user's ID if it is still empty, so a
            // save always stamps a user.
            sqlParam.Value = Author;
            sqlCmd.Parameters.Add(sqlParam);
        }

        #endregion Utility
    }
}
