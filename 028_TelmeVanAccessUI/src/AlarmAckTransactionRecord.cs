/*
 * Loads one alarm acknowledgement transaction from the system database by its transaction ID and
 * can write the acknowledge and clear details back. The constructor resets the numeric fields,
 * stores the ID and calls Read at once, so building an instance opens a connection and runs a
 * stored procedure. Read copies the columns of the first returned row into the properties. Update
 * sends back only the acknowledge and clear times, the two user GUIDs, the cleared ID and the
 * transaction ID. Both methods pass failures to the application's exception handler, which decides
 * whether the caller sees them.
 */
using System;
using System.Security;
using System.Threading;
using System.Security.Principal;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Common.Security;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Data;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// In-memory copy of one acknowledgement transaction row. Its values are only as fresh as the
    /// last Read, and changes reach the database only through Update.
    /// </summary>
    public class AlarmAckTransactionRecord
    {
        public Int64 TransactionID { get; set; }
        /// <summary>
        /// Starts at -1 from its backing field and keeps that value if Read finds no row or fails
        /// before reaching this column.
        /// </summary>
        public Int64 AlarmAckID
        {
            get { return _nAlarmAckID; }
            set { _nAlarmAckID = value; }
        }
        public Int64 AlarmAckTransactionID
        {
            get { return _nAlarmAckTransactionID; }
            set { _nAlarmAckTransactionID = value; }
        }
        public AlarmAckTrigger AckTrigger { get; set; }
        public int PriorityID { get; set; }
        public string PriorityLevelName
        {
            get { return _strPriorityLevelName; }
            set { _strPriorityLevelName = value; }
        }
        public AlarmAckPriority AckPriority { get; set; }
        public DateTime AckDateTime
        {
            get { return _dtAckDateTime; }
            set { _dtAckDateTime = value; }
        }
        public DateTime AckGMTDateTime
        {
            get { return _dtAckGMTDateTime; }
            set { _dtAckGMTDateTime = value; }
        }
        public DateTime ClearedDateTime
        {
            get { return _dtClearedDateTime; }
            set { _dtClearedDateTime = value; }
        }
        public DateTime ClearedGMTDateTime
        {
            get { return _dtClearedGMTDateTime; }
            set { _dtClearedGMTDateTime = value; }
        }
        /// <summary>
        /// The getter fills an empty GUID with the current thread user's ID and stores it, so the
        /// first read of an unset author also assigns it.
        /// </summary>
        public Guid Author
        {
            get
            {
                if (_guidAuthorUserID == Guid.Empty)
                    _guidAuthorUserID = CurrentIDentity.UserId;
                return _guidAuthorUserID;
            }
            set { _guidAuthorUserID = value; }
        }
        /// <summary>
        /// Same lazy fallback as Author. Reading this property on a record with no cleared user
        /// stamps it with the current user.
        /// </summary>
        public Guid ClearedAuthor
        {
            get
            {
                if (_guidClearedUserID == Guid.Empty)
                    _guidClearedUserID = CurrentIDentity.UserId;
                return _guidClearedUserID;
            }
            set { _guidClearedUserID = value; }
        }
        public string AcknowledgedBy
        {
            get { return _strAcknowledgedBy; }
            set { _strAcknowledgedBy = value; }
        }
        public string AcknowledgedByFullName
        {
            get { return _strAcknowledgedByFullName; }
            set { _strAcknowledgedByFullName = value; }
        }
        public int AckClearedID { get; set; }
        public int SITEID { get; set; }
        public string SITEName
        {
            get { return _strSITEName; }
            set { _strSITEName = value; }
        }
        public int ChannelID { get; set; }
        public string ChannelName
        {
            get { return _strChannelName; }
            set { _strChannelName = value; }
        }
        public int SCPID { get; set; }
        public string SCPName
        {
            get { return _strSCPName; }
            set { _strSCPName = value; }
        }
        public long SerialNumber { get; set; }
        public DateTime TransTime
        {
            get { return _dtTransTime; }
            set { _dtTransTime = value; }
        }
        public DateTime GMTTime
        {
            get { return _dtGMTTime; }
            set { _dtGMTTime = value; }
        }
        public DateTime RecordTime
        {
            get { return _dtRecordTime; }
            set { _dtRecordTime = value; }
        }
        public int SourceTypeID { get; set; }
        public int SourceID { get; set; }
        public int SourceDBID { get; set; }
        public string SourceName
        {
            get { return _strSourceName; }
            set { _strSourceName = value; }
        }
        public int TransactionTypeID { get; set; }
        public int TranCode { get; set; }
        public string SourceDescription
        {
            get { return _strSourceDescription; }
            set { _strSourceDescription = value; }
        }
        public string TypeDescription
        {
            get { return _strTypeDescription; }
            set { _strTypeDescription = value; }
        }
        public string TranCodeDescription
        {
            get { return _strTranCodeDescription; }
            set { _strTranCodeDescription = value; }
        }
        public int NameSpaceID { get; set; }
        public Int64 CardHolderID { get; set; }
        public Int64 CardNumber { get; set; }
        public string CardHolderName
        {
            get { return _strCardHolderName; }
            set { _strCardHolderName = value; }
        }
        public int? ParentNameSpaceId { get; set; }
        public int ParentNodeId { get; set; }
        /// <summary>
        /// Casts the thread principal's identity to IDIdentity. The cast throws if the identity is
        /// another type, and Author and ClearedAuthor depend on it whenever their field is empty.
        /// </summary>
        private IDIdentity CurrentIDentity
        {
            get { return (IDIdentity)Thread.CurrentPrincipal.Identity; }
        }
        /// <summary>
        /// -1 marks an ID that has not been loaded from the database.
        /// </summary>
        private Int64 _nAlarmAckID = -1;
        private Int64 _nAlarmAckTransactionID = -1;
        private String _strPriorityLevelName = String.Empty;
        /// <summary>
        /// Timestamps default to the local time when the instance is created. If no row is read,
        /// these creation-time values are what Update would send.
        /// </summary>
        private DateTime _dtAckDateTime = DateTime.Now;
        private DateTime _dtAckGMTDateTime = DateTime.Now;
        private DateTime _dtClearedDateTime = DateTime.Now;
        private DateTime _dtClearedGMTDateTime = DateTime.Now;
        /// <summary>
        /// Guid.Empty means no user is set. This is the value that triggers the current-user
        /// fallback in the two author getters.
        /// </summary>
        private Guid _guidAuthorUserID = Guid.Empty;
        private Guid _guidClearedUserID = Guid.Empty;
        private String _strAcknowledgedBy = String.Empty;
        private String _strAcknowledgedByFullName = String.Empty;
        private String _strSITEName = String.Empty;
        private String _strChannelName = String.Empty;
        private String _strSCPName = String.Empty;
        private DateTime _dtTransTime = DateTime.Now;
        /// <summary>
        /// The GMT default is the creation time converted to UTC, unlike the other timestamp
        /// defaults, which stay local.
        /// </summary>
        private DateTime _dtGMTTime = DateTime.Now.ToUniversalTime();
        private DateTime _dtRecordTime = DateTime.Now;
        private String _strSourceName = String.Empty;
        private String _strSourceDescription = String.Empty;
        private String _strTypeDescription = String.Empty;
        private String _strTranCodeDescription = String.Empty;
        private String _strCardHolderName = String.Empty;
        /// <summary>
        /// After these resets, a transaction ID with no matching row leaves an object with zero
        /// IDs, -1 ack IDs, null AckPriority and AckTrigger, and creation-time timestamps. No
        /// exception is raised in that case.
        /// </summary>
        public AlarmAckTransactionRecord(long nTransactionID)
        {
            CardNumber = 0;
            CardHolderID = 0;
            NameSpaceID = 0;
            TranCode = 0;
            TransactionTypeID = 0;
            SourceDBID = 0;
            SourceID = 0;
            SourceTypeID = 0;
            SerialNumber = 0;
            SCPID = 0;
            ChannelID = 0;
            SITEID = 0;
            AckClearedID = 0;
            AckPriority = null;
            PriorityID = 0;
            AckTrigger = null;
            TransactionID = nTransactionID;
            Read();
        }

        public void Create()
        {
        }
        /// <summary>
        /// Runs ID_AlarmAckTransRead with the stored TransactionID and overwrites the properties
        /// from the result. It can be called again later to refresh an existing instance.
        /// </summary>
        public void Read()
        {
            try
            {
                SqlCommand cmd = null;
                SqlParameter param = null;

                // The using block closes the connection on every exit path, including exceptions
                // thrown while reading.
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    cmd = new SqlCommand("ID_AlarmAckTransRead", conn);
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    param = new SqlParameter("@Transaction_ID", SqlDbType.BigInt);
                    SqlParamHelper.SetLong(param, TransactionID);
                    cmd.Parameters.Add(param);

                    conn.Open();
                    using (SqlDataReader sqldr = cmd.ExecuteReader())
                    {
                        // Only the first row is consumed. When the procedure returns nothing,
                        // every property keeps its previous value.
                        if (sqldr.Read())
                        {
                            AlarmAckID = SqlParamHelper.GetLong(sqldr["AlarmAck_ID"]);
                            AckClearedID = SqlParamHelper.GetInt(sqldr["AckCleared_ID"]);
                            AckDateTime = SqlParamHelper.GetDateTime(sqldr["AckDateTime"]);
                            AckGMTDateTime = SqlParamHelper.GetDateTime(sqldr["AckGMTDateTime"]);
                            ClearedDateTime = SqlParamHelper.GetDateTime(sqldr["ClearedDateTime"]);
                            ClearedGMTDateTime = SqlParamHelper.GetDateTime(sqldr["ClearedGMTDateTime"]);
                            AcknowledgedBy = SqlParamHelper.GetString(sqldr["AcknowledgedBy"]);
                            AcknowledgedByFullName = SqlParamHelper.GetString(sqldr["AcknowledgedByFullName"]);
                            // A new priority object is built from the level ID on each read, which
                            // replaces the null set by the constructor.
                            AckPriority = new AlarmAckPriority(SqlParamHelper.GetInt(sqldr["AlarmAckPriorityLevel_ID"]));
                            AlarmAckTransactionID = SqlParamHelper.GetLong(sqldr["AlarmAckTransaction_ID"]);
                            AckTrigger = new AlarmAckTrigger(SqlParamHelper.GetInt(sqldr["AlarmAckTrigger_ID"]));
                            CardHolderID = SqlParamHelper.GetLong(sqldr["CardHolder_ID"]);
                            CardHolderName = SqlParamHelper.GetString(sqldr["CardHolder_Name"]);
                            CardNumber = SqlParamHelper.GetLong(sqldr["Card_Number"]);
                            ChannelID = SqlParamHelper.GetInt(sqldr["Channel_ID"]);
                            ChannelName = SqlParamHelper.GetString(sqldr["Channel_Name"]);
                            GMTTime = SqlParamHelper.GetDateTime(sqldr["GMT_Time"]);
                            NameSpaceID = SqlParamHelper.GetInt(sqldr["NameSpace_ID"]);
                            PriorityID = SqlParamHelper.GetInt(sqldr["Priority_ID"]);
                            PriorityLevelName = SqlParamHelper.GetString(sqldr["PriorityLevelName"]);
                            RecordTime = SqlParamHelper.GetDateTime(sqldr["Record_Time"]);
                            SCPID = SqlParamHelper.GetInt(sqldr["SCP_ID"]);
                            SCPName = SqlParamHelper.GetString(sqldr["SCP_Name"]);
                            SerialNumber = SqlParamHelper.GetLong(sqldr["Serial_Number"]);
                            SITEID = SqlParamHelper.GetInt(sqldr["SITE_ID"]);
                            SITEName = SqlParamHelper.GetString(sqldr["SITE_Name"]);
                            SourceDBID = SqlParamHelper.GetInt(sqldr["Source_DB_ID"]);
                            SourceDescription = SqlParamHelper.GetString(sqldr["SourceDescription"]);
                            SourceID = SqlParamHelper.GetInt(sqldr["Source_ID"]);
                            SourceName = SqlParamHelper.GetString(sqldr["Source_Name"]);
                            SourceTypeID = SqlParamHelper.GetInt(sqldr["SourceType_ID"]);
                            TranCode = SqlParamHelper.GetInt(sqldr["Tran_Code"]);
                            TranCodeDescription = SqlParamHelper.GetString(sqldr["TranCodeDescription"]);
                            // TransactionID is overwritten from the same column as
                            // AlarmAckTransactionID, so after a read both hold that value. For
                            // example, constructing with 500 and reading a row whose
                            // AlarmAckTransaction_ID is 42 leaves TransactionID at 42, and Update
                            // then targets 42.
                            TransactionID = SqlParamHelper.GetLong(sqldr["AlarmAckTransaction_ID"]);
                            TransactionTypeID = SqlParamHelper.GetInt(sqldr["TransactionType_ID"]);
                            TransTime = SqlParamHelper.GetDateTime(sqldr["Trans_Time"]);
                            TypeDescription = SqlParamHelper.GetString(sqldr["TypeDescription"]);
                            // The column is turned into a string and then parsed, and the result
                            // goes through the property setter. If the parsed value is empty, the
                            // getter's current-user fallback applies later.
                            Author = SqlParamHelper.GetGuid(sqldr["UserID"].ToString());
                            ClearedAuthor = SqlParamHelper.GetGuid(sqldr["ClearedUserID"].ToString());
                            // Although the property is nullable, it is assigned from GetInt here,
                            // so any successful read gives it a value.
                            ParentNameSpaceId = SqlParamHelper.GetInt(sqldr["Parent_NameSpace_ID"]);
                            ParentNodeId = SqlParamHelper.GetInt(sqldr["Parent_Node_ID"]);
                        }
                    }
                }
            }
            catch (ReadDataException readdataex)
            {
                // An already-wrapped read exception goes to the handler unchanged. It is rethrown
                // with its original stack only when the handler returns true; otherwise it is
                // swallowed and the object keeps whatever fields were assigned before the failure.
                if (AppContext.One.ExHandler.Handle(readdataex))
                    throw;
            }
            catch (Exception ex)
            {
                // Any other error is traced, then wrapped with the class name so the handler sees
                // a read failure for this type.
                ex.WriteToTrace();
                ReadDataException dbex = new ReadDataException(ex, Access.Common.Constant.ExceptionFailAccessBoRead,
                        GetType().Name);
                // Throwing the wrapper starts a new stack trace, and the original error stays
                // available as the wrapped exception. If the handler returns false, the caller
                // sees no error.
                if (AppContext.One.ExHandler.Handle(dbex))
                    throw dbex;
            }
        }
        /// <summary>
        /// Calls ID_AlarmAckTranUpdate with eight parameters keyed by TransactionID. The
        /// affected-row count from ExecuteNonQuery is not checked, so a missing row passes
        /// silently.
        /// </summary>
        public void Update()
        {
            try
            {
                SqlCommand cmd = null;
                SqlParameter param = null;

                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    cmd = new SqlCommand("ID_AlarmAckTranUpdate", conn);
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    param = new SqlParameter("@AckDateTime", SqlDbType.DateTime);
                    SqlParamHelper.SetDateTime(param, AckDateTime);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@AckGMTDateTime", SqlDbType.DateTime);
                    SqlParamHelper.SetDateTime(param, AckGMTDateTime);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@ClearedDateTime", SqlDbType.DateTime);
                    SqlParamHelper.SetDateTime(param, ClearedDateTime);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@ClearedGMTDateTime", SqlDbType.DateTime);
                    SqlParamHelper.SetDateTime(param, ClearedGMTDateTime);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                    // The backing field is sent rather than the Author property, so the
                    // current-user fallback only reaches the database if Author was read or set
                    // earlier. Otherwise Guid.Empty is passed to SetGuid.
                    SqlParamHelper.SetGuid(param, _guidAuthorUserID);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@ClearedUserID", SqlDbType.UniqueIdentifier);
                    // ClearedAuthor works the same way: an unread, empty cleared user is sent as
                    // Guid.Empty.
                    SqlParamHelper.SetGuid(param, _guidClearedUserID);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@AckCleared_ID", SqlDbType.Int);
                    SqlParamHelper.SetInt(param, AckClearedID);
                    cmd.Parameters.Add(param);

                    // This is the row key. After a Read it holds the AlarmAckTransaction_ID value
                    // loaded from the row.
                    param = new SqlParameter("@Transaction_ID", SqlDbType.BigInt);
                    SqlParamHelper.SetLong(param, TransactionID);
                    cmd.Parameters.Add(param);

                    conn.Open();
                    cmd.ExecuteNonQuery();
                }
            }
            catch (UpdateDataException updatedataex)
            {
                if (AppContext.One.ExHandler.Handle(updatedataex))
                    throw;  //do not rewrap UpdateData exceptions
            }
            catch (Exception ex)
            {
                // Other failures are traced and wrapped with the class name, mirroring Read.
                // Whether the caller sees the error depends on the handler's return value.
                ex.WriteToTrace();
                UpdateDataException dbex = new UpdateDataException(ex, Access.Common.Constant.ExceptionFailAccessBoUpdate,
                        GetType().Name);
                if (AppContext.One.ExHandler.Handle(dbex))
                    throw dbex;
            }
        }
        public void Delete()
        {

        }
    }
}
