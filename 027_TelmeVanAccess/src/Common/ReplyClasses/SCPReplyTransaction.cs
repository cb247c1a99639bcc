/*
 * Decodes a controller transaction from its raw byte reply, records it through a stored procedure,
 * and keeps the details the database returns. A derived class constructs from raw bytes, and
 * SetTransactionProperties splits them into serial number, GMT seconds, source and transaction
 * type, and code. It turns the time into both a UTC DateTime and, through a native call, the
 * panel's local time. Transactions made in software use SetSoftwareTransactionProperties instead
 * and have no serial number. Write takes the command from the subclass's
 * CreateCommandWithParameters, adds the shared input and output parameters, runs it, copies the
 * outputs and any global trigger rows into properties, and finally updates the point status table
 * through a separate data context.
 */
using TelmeVan.Common;
using TelmeVan.Controllers;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Runtime.InteropServices;

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>
    /// Base type for transaction replies. A subclass supplies the stored-procedure command and may
    /// override Description and EvaluateTriggerConditions.
    /// </summary>
    [Serializable]
    public abstract class SCPReplyTransaction
    {
        #region Interop
        /// <summary>
        /// Native conversion from a controller's GMT seconds value to its local seconds value for a
        /// given SCP number. Within this class it is reached only through the ScpGmtTimeToLocalTime
        /// delegate.
        /// </summary>
        [DllImport("Scpd_Net.dll", CharSet = CharSet.Ansi, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        [System.ComponentModel.Localizable(false)]
        private static extern int GetScpLocalTime(Int16 SCPNumber, Int32 GMTStandardTime);
        #endregion

        #region Fields
        private MercurySCPTransSrcType _sourceType;
        private Int16 _sourceNumber;
        private MercurySCPTransType _transType;
        private Int16 _transCode;
        /// <summary>
        /// Set together with TransCode when properties are decoded. Write may later rewrite
        /// TransCode for comm status replies, but this field keeps the code as it was received.
        /// </summary>
        private Int16 _initialTransCode; // initial transaction code needed to handle the case of panel being offline
        private Int16 _panelNumber;
        private Int32 _serialNumber;
        /// <summary>
        /// All three times start at construction time. Decoding raw bytes replaces TransactionTime
        /// and LocalTransactionTime. Software transactions keep these construction-time values, and
        /// RecievedTransactionTime is reset to the current time in both paths.
        /// </summary>
        private DateTime _transactionTime = DateTime.Now;
        private DateTime _localTime = DateTime.Now;
        private DateTime _recieveTime = DateTime.Now;
        private Boolean _notifyEventServerWithTransaction = true;
        /// <summary>
        /// The NonSerialized fields are left out of binary serialization. After deserialization
        /// they hold defaults (false, or a null list) because neither constructors nor field
        /// initializers run then.
        /// </summary>
        [NonSerialized]
        private Boolean _notifyAlarmAck = false;

        [NonSerialized]
        private Boolean _isTriggeringAlarmAck;

        [NonSerialized]
        protected Boolean _ignoredByUser = false;

        //Global trigger
        [NonSerialized]
        private List<GlobalTrigger> _associatedGlobalTriggers = new List<GlobalTrigger>();


        // Index and Byte length constants for passing data off to appropriate class
        private const Int32 INDEX_SERIAL = 0;
        /// <summary>
        /// Offsets of the fixed 16-byte header. The serial number (Int32) is at 0 and the GMT
        /// seconds (Int32) at 4. Four Int16 values follow at 8, 10, 12 and 14: source type, source
        /// number, transaction type and code. Any argument specific to the transaction starts at
        /// 16.
        /// </summary>
        private const Int32 INDEX_TIME = 4;
        private const Int32 INDEX_SOURCE_TYPE = 8;
        private const Int32 INDEX_SOURCE_NUMBER = 10;
        private const Int32 INDEX_TRANS_TYPE = 12;
        private const Int32 INDEX_TRANS_CODE = 14;
        private const Int32 INDEX_TRANSACTION_ARG = 16;


        // Constants
        protected const Int32 INVALID_TRANSACTION_ID = -1; // matches ID_RecordTransaction_101 return value for default error
        protected const Int32 INVALID_DB_CONNECTION = -2;  // if the connection is null, we want to return something to indicate that condition
        protected const Int32 INVALID_PANEL_NUMBER = -1;
        /// <summary>
        /// A transaction is at most 120 bytes, so the argument after the 16-byte header can take at
        /// most 104 bytes.
        /// </summary>
        protected const Int32 MAX_TRANSACTION_LENGTH = 120;
        protected const Int32 MAX_TRANS_ARG_LENGTH = MAX_TRANSACTION_LENGTH - INDEX_TRANSACTION_ARG; // = 120 - 16
        /// <summary>
        /// Comm status codes that Write chooses between when it remaps a TypeSysComm reply: 2 for
        /// both hosts offline, 3 for both online, 5 for only the primary online and 6 for only the
        /// alternate online.
        /// </summary>
        protected const Int32 HOST_ALL_OFFLINE = 2;
        protected const Int32 HOST_ALL_ONLINE = 3;
        protected const Int32 HOST_PRIM_ONLINE = 5;
        protected const Int32 HOST_ALT_ONLINE = 6;

        public const Int32 GLOBAL_TRIGGER_INDICATOR = 9999;

        /// <summary>
        /// Defaults to the native GetScpLocalTime. It is internal and not readonly, so code in the
        /// same assembly can swap the conversion used by CreateLocalTransactionTime.
        /// </summary>
        internal static Func<Int16, Int32, Int32> ScpGmtTimeToLocalTime = GetScpLocalTime;
        /// <summary>
        /// Unix epoch in UTC. Raw transaction times count seconds from this point.
        /// </summary>
        private static readonly DateTime TransactionTimeBase = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);

        #endregion

        #region Constructors
        /// <summary>
        /// Panel number and transaction ID both start at -1. CreateLocalTransactionTime skips the
        /// native call for panel -1, and UpdatePointStatusTable tests the transaction ID against
        /// -1. NotifyTransaction starts true.
        /// </summary>
        protected SCPReplyTransaction()
        {
            PanelNumber = INVALID_PANEL_NUMBER;
            TransactionId = INVALID_TRANSACTION_ID;
            NotifyTransaction = true;
        }

        /// <summary>
        /// Chains to the parameterless constructor first, so the -1 defaults are in place before
        /// the raw bytes overwrite the panel number. TransactionId stays -1 until Write sets it.
        /// </summary>
        protected SCPReplyTransaction(Int16 SCP_Number, Byte[] baRawData)
            : this()
        {
            SetTransactionProperties(SCP_Number, baRawData);
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Each subclass returns the stored-procedure command for its transaction type. Write then
        /// adds the shared input and output parameters to that command, so a subclass needs to add
        /// only its own extra parameters.
        /// </summary>
        protected abstract SqlCommand CreateCommandWithParameters(SqlConnection connection);
        #endregion

        #region Properties
        public SystemGeneratedFlags SystemGeneratedFlag { get; set; }

        public Int16 PanelNumber
        {
            get { return _panelNumber; }
            set { _panelNumber = value; }
        }

        public Int32 SerialNumber
        {
            get { return _serialNumber; }
            set { _serialNumber = value; }
        }

        [System.ComponentModel.Localizable(false)]
        public DateTime TransactionTime
        {
            get { return _transactionTime; }
            set { _transactionTime = value; }
        }

        [System.ComponentModel.Localizable(false)]
        public DateTime LocalTransactionTime
        {
            get { return _localTime; }
            set { _localTime = value; }
        }

        public DateTime RecievedTransactionTime
        {
            get { return _recieveTime; }
            set { _recieveTime = value; }
        }

        public MercurySCPTransSrcType SourceType
        {
            get { return _sourceType; }
            set { _sourceType = value; }
        }

        public Int16 SourceNum
        {
            get { return _sourceNumber; }
            set { _sourceNumber = value; }
        }

        public MercurySCPTransType TransType
        {
            get { return _transType; }
            set { _transType = value; }
        }

        public Int16 TransCode
        {
            get { return _transCode; }
            set { _transCode = value; }
        }

        public Int16 InitialTransCode
        {
            get { return _initialTransCode; }
            set { _initialTransCode = value; }
        }

        /// <summary>
        /// Holds -1 before Write, the ID returned by the stored procedure after Write, and -2 after
        /// Write is given a null connection.
        /// </summary>
        public Int64 TransactionId { get; set; }

        // Information needed to build popup alert for activity monitor
        public String ControllerName { get; set; }

        /// <summary>
        /// NamespaceId and the site, channel, source, description and cardholder values below are
        /// filled from output parameters in Write. A NamespaceId or SourceDatabaseId of -1 stops
        /// UpdatePointStatusTable.
        /// </summary>
        public Int16 NamespaceId { get; set; }

        public Int16 SiteId { get; set; }

        public String SiteName { get; set; }

        public Int16 ChannelId { get; set; }

        public String ChannelName { get; set; }

        public Int16 SourceDatabaseId { get; set; }

        public String SourceName { get; set; }

        public String TypeDescription { get; set; }

        public String SourceTypeDescription { get; set; }

        public String TranCodeDescription { get; set; }

        public String CardholderName { get; set; }
        public Int64 CardholderId { get; set; }

        public Int32 IconIndex { get; set; }

        public DateTime RecordTime { get; set; }

        public Boolean IsTriggeringAlarmAck
        {
            get { return _isTriggeringAlarmAck; }
            set { _isTriggeringAlarmAck = value; }
        }

        /// <summary>
        /// Write replaces this with a new list before it loads trigger rows, so triggers from an
        /// earlier Write don't carry over.
        /// </summary>
        public List<GlobalTrigger> AssociatedGlobalTriggers
        {
            get { return _associatedGlobalTriggers; }
            set { _associatedGlobalTriggers = value; }
        }

        [System.ComponentModel.Localizable(false)]
        public virtual String Description
        {
            get
            {
                // Spreads the fields over four lines separated by tabs. The DateTime values use
                // the current culture's default ToString format.
                String description =
                    "\tPanel #" + this.PanelNumber.ToString() +
                    "\tSerial:" +
                    this.SerialNumber.ToString() +
                    "\tTransactionTime:" +
                    this.TransactionTime.ToString() +
                    "\tLocalTime:" +
                    this.LocalTransactionTime.ToString() +
                    "\tReceived Time:" +
                    this.RecievedTransactionTime.ToString() +
                    Environment.NewLine +
                    "\tSrcType:" +
                    this.SourceType.ToString() +
                    "\tSrcNum:" +
                    this.SourceNum.ToString() +
                    Environment.NewLine +
                    "\tTransType:" +
                    this.TransType.ToString() +
                    "\tTransCode:" +
                    this.TransCode.ToString() +
                    Environment.NewLine +
                    "\tNotifyingEventService:" +
                    this.NotifyTransaction.ToString();

                return description;
            }
        }

        public Boolean NotifyTransaction
        {
            get { return _notifyEventServerWithTransaction; }
            set { _notifyEventServerWithTransaction = value; }
        }

        public Boolean NotifyAlarmAck
        {
            get { return _notifyAlarmAck; }
            set { _notifyAlarmAck = value; }
        }

        /// <summary>
        /// Write sets this to true when the stored procedure returns transaction ID -1. Write never
        /// sets it back to false.
        /// </summary>
        public Boolean IgnoredByUser
        {
            get { return _ignoredByUser; }
            set { _ignoredByUser = value; }
        }
        #endregion

        /// <summary>
        /// Adds the raw seconds to the UTC epoch. For example, 86400 gives 1970-01-02 00:00:00 UTC,
        /// and a negative value gives a time before 1970.
        /// </summary>
        private static DateTime CreateTransactionTime(Int32 transactionTime)
        {
            DateTime time = TransactionTimeBase.AddSeconds(transactionTime);
            return time;
        }

        /// <summary>
        /// Converts the GMT seconds to the panel's local seconds with the delegate, then builds a
        /// DateTime of Local kind from the 1970 epoch.
        /// </summary>
        private static DateTime CreateLocalTransactionTime(Int16 scpNumber, Int32 transactionTime)
        {
            Int32 localTime = 0;
            // For panel -1 there is no controller to ask, so localTime stays 0 and the result is
            // 1970-01-01 00:00:00 local time.
            if (scpNumber != INVALID_PANEL_NUMBER)
            {
                localTime = ScpGmtTimeToLocalTime(scpNumber, transactionTime);
            }

            DateTime epoch = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Local);
            // localTime is multiplied by the Int64 constant TicksPerSecond, so the product is
            // computed in 64 bits and does not overflow. For example, 60 seconds gives epoch ticks
            // plus 600,000,000, which is 00:01:00 on that day.
            Int64 ticks = (Int64)(localTime * TimeSpan.TicksPerSecond + epoch.Ticks);
            DateTime dateTimeLocal = new DateTime(ticks, DateTimeKind.Local);
            return dateTimeLocal;
        }

        /// <summary>
        /// Reads the GMT seconds once and uses them for both the UTC time and the local time. Every
        /// read is at offset 14 or below, so the array needs at least 16 bytes or BitConverter
        /// throws.
        /// </summary>
        private void SetTransactionProperties(Int16 scpNumber, Byte[] rawData)
        {
            Int32 gmtTransactionTime = BitConverter.ToInt32(rawData, INDEX_TIME);

            SetTransactionProperties(
                scpNumber,
                CreateTransactionTime(gmtTransactionTime),
                CreateLocalTransactionTime(scpNumber, gmtTransactionTime),
                BitConverter.ToInt32(rawData, INDEX_SERIAL),
                (MercurySCPTransSrcType)BitConverter.ToInt16(rawData, INDEX_SOURCE_TYPE),
                BitConverter.ToInt16(rawData, INDEX_SOURCE_NUMBER),
                (MercurySCPTransType)BitConverter.ToInt16(rawData, INDEX_TRANS_TYPE),
                BitConverter.ToInt16(rawData, INDEX_TRANS_CODE));
        }

        /// <summary>
        /// Sets the fields shared with software transactions first, then the serial number and both
        /// times, which only decoded replies carry.
        /// </summary>
        private void SetTransactionProperties(
            Int16 scpNumber,
            DateTime transactionTime,
            DateTime localTransactionTime,
            Int32 serialNumber,
            MercurySCPTransSrcType sourceType,
            Int16 sourceNumber,
            MercurySCPTransType transactionType,
            Int16 transactionCode)
        {
            SetMinimumRequiredTransactionProperties(scpNumber, sourceType, sourceNumber, transactionType, transactionCode);

            SerialNumber = serialNumber;
            TransactionTime = transactionTime;
            LocalTransactionTime = localTransactionTime;
        }

        /// <summary>
        /// For transactions that did not come from controller bytes. SerialNumber becomes -1, and
        /// both transaction times keep their construction-time values.
        /// </summary>
        protected void SetSoftwareTransactionProperties(
            Int16 scpNumber,
            MercurySCPTransSrcType sourceType,
            Int16 sourceNumber,
            MercurySCPTransType transactionType,
            Int16 transactionCode)
        {
            SetMinimumRequiredTransactionProperties(scpNumber, sourceType, sourceNumber, transactionType, transactionCode);

            SerialNumber = INVALID_TRANSACTION_ID;
        }

        private void SetMinimumRequiredTransactionProperties(
            Int16 scpNumber,
            MercurySCPTransSrcType sourceType,
            Int16 sourceNumber,
            MercurySCPTransType transactionType,
            Int16 transactionCode)
        {
            PanelNumber = scpNumber;
            SourceType = sourceType;
            SourceNum = sourceNumber;
            TransType = transactionType;
            // Both code fields start equal here. Only TransCode can change later, in Write.
            InitialTransCode = TransCode = transactionCode;

            // RecordTime is a placeholder until Write reads @RecordTime back from the database.
            RecievedTransactionTime = RecordTime = DateTime.Now;
        }



        [System.ComponentModel.Localizable(false)]
        public Int64 Write(SqlConnection connection)
        {
            // Reset on every call, so a call that fails to open the connection returns -1 rather
            // than an ID from an earlier call.
            TransactionId = INVALID_TRANSACTION_ID;

            // Determine if connection object has been defined within base class.  If connection was created
            if (connection != null)
            {
                // Opens the caller's connection if it is not already open. Write never closes it,
                // so the caller keeps ownership. A failing Open throws out of Write.
                if (connection.State != System.Data.ConnectionState.Open)
                { // open the connection if it is not already open
                    connection.Open();
                }

                // Checked again after Open. If the connection is still not open, Write only logs a
                // message and returns -1.
                if (connection.State == System.Data.ConnectionState.Open)
                {
                    SqlCommand recordTransaction = CreateCommandWithParameters(connection);

                    SqlParameter inputParameter = null;

                    // Set again even though the subclass may already have done so, which
                    // guarantees the command runs as a stored procedure.
                    recordTransaction.CommandType = CommandType.StoredProcedure;

                    // CommandTimeout is in seconds, so the stored procedure gets 10 seconds, the
                    // value of INDEX_SOURCE_NUMBER.
                    recordTransaction.CommandTimeout = INDEX_SOURCE_NUMBER;

                    // The input parameters carry the decoded header fields. The enum fields are
                    // passed as their Int16 values, and the Int32 serial number goes into a
                    // BigInt.
                    inputParameter = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                    inputParameter.SetShort(PanelNumber);
                    recordTransaction.Parameters.Add(inputParameter);

                    inputParameter = new SqlParameter("@Serial_Number", SqlDbType.BigInt);
                    inputParameter.SetLong(SerialNumber);
                    recordTransaction.Parameters.Add(inputParameter);

                    inputParameter = new SqlParameter("@GMT_Time", SqlDbType.DateTime);
                    inputParameter.SetDateTime(TransactionTime);
                    recordTransaction.Parameters.Add(inputParameter);

                    inputParameter = new SqlParameter("@SourceType_ID", SqlDbType.SmallInt);
                    inputParameter.SetShort((Int16)SourceType);
                    recordTransaction.Parameters.Add(inputParameter);

                    inputParameter = new SqlParameter("@Source_ID", SqlDbType.SmallInt);
                    inputParameter.SetShort(SourceNum);
                    recordTransaction.Parameters.Add(inputParameter);

                    inputParameter = new SqlParameter("@TransactionType_ID", SqlDbType.SmallInt);
                    inputParameter.SetShort((Int16)TransType);
                    recordTransaction.Parameters.Add(inputParameter);

                    inputParameter = new SqlParameter("@LocalTime", SqlDbType.DateTime);
                    inputParameter.SetDateTime(LocalTransactionTime);
                    recordTransaction.Parameters.Add(inputParameter);

                    // if the transaction is a comm status change, check the SCP record for primary, alternate, and dual has gone true
                    if (this is TransTypes.TypeSysComm)
                    {
                        // check to determine if the comm status was received for a non-redundant controller
                        Boolean isNonRedundantStatus = true;
                        // Opens its own data context on the system connection string, not the
                        // caller's connection, to look up this panel's SCP row.
                        using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                        {
                            // The query yields the RedundantChannel_ID of an SCP row matching
                            // PanelNumber whose value is above -1, or null when no row matches.
                            // Only a null result clears the flag and skips the remap.
                            if (!dc.SCPs.Where(controllers => controllers.SCP_ID == PanelNumber
                                && controllers.RedundantChannel_ID.HasValue
                                && (Int32)controllers.RedundantChannel_ID > -1)
                                .Select(controllers => controllers.RedundantChannel_ID)
                                .FirstOrDefault().HasValue)
                            {
                                isNonRedundantStatus = false;
                            }
                        }
                        // if the status is redundant, set the trancode based on the app sym comm statuses
                        if (isNonRedundantStatus)
                        {
                            // Only codes 2 and 3 are remapped, using the reply's current primary
                            // and alternate states. For example, code 3 with primary Online and
                            // alternate Offline becomes 5. A pair of states that matches none of
                            // the four branches leaves the code unchanged.
                            if (TransCode == HOST_ALL_OFFLINE
                                || TransCode == HOST_ALL_ONLINE)
                            {
                                if (((TransTypes.TypeSysComm)this).CurrentPrimaryComm == (int)ControllerCommStates.Offline
                                    && ((TransTypes.TypeSysComm)this).CurrentAlternateComm == (int)ControllerCommStates.Offline)
                                {
                                    TransCode = HOST_ALL_OFFLINE;
                                }
                                else if (((TransTypes.TypeSysComm)this).CurrentPrimaryComm == (int)ControllerCommStates.Online
                                    && ((TransTypes.TypeSysComm)this).CurrentAlternateComm == (int)ControllerCommStates.Online)
                                {
                                    TransCode = HOST_ALL_ONLINE;
                                }
                                else if (((TransTypes.TypeSysComm)this).CurrentPrimaryComm == (int)ControllerCommStates.Online
                                    && ((TransTypes.TypeSysComm)this).CurrentAlternateComm == (int)ControllerCommStates.Offline)
                                {
                                    TransCode = HOST_PRIM_ONLINE;
                                }
                                else if (((TransTypes.TypeSysComm)this).CurrentPrimaryComm == (int)ControllerCommStates.Offline
                                    && ((TransTypes.TypeSysComm)this).CurrentAlternateComm == (int)ControllerCommStates.Online)
                                {
                                    TransCode = HOST_ALT_ONLINE;
                                }
                            } // else is some status other than ALL OFFLINE or ALL ONLINE
                        }
                    }

                    // Added after the remap, so the stored procedure receives the possibly
                    // rewritten TransCode.
                    inputParameter = new SqlParameter("@Tran_Code", SqlDbType.SmallInt);
                    inputParameter.SetShort(TransCode);
                    recordTransaction.Parameters.Add(inputParameter);

                    // Output parameters whose values are read after the procedure runs. The
                    // NVarChar sizes of 256 or 150 characters bound the strings that come back.
                    inputParameter = new SqlParameter("@Transaction_ID", SqlDbType.BigInt);
                    inputParameter.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(inputParameter);

                    SqlParameter siteId;
                    siteId = new SqlParameter("@siteID", SqlDbType.SmallInt);
                    siteId.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(siteId);

                    SqlParameter siteName;
                    siteName = new SqlParameter("@SiteName", SqlDbType.NVarChar, 256);
                    siteName.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(siteName);

                    SqlParameter channelId;
                    channelId = new SqlParameter("@channelID", SqlDbType.SmallInt);
                    channelId.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(channelId);

                    SqlParameter channelName;
                    channelName = new SqlParameter("@ChannelName", SqlDbType.NVarChar, 256);
                    channelName.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(channelName);

                    SqlParameter panelName;
                    panelName = new SqlParameter("@PanelName", SqlDbType.NVarChar, 256);
                    panelName.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(panelName);

                    SqlParameter namespaceId;
                    namespaceId = new SqlParameter("@NameSpace_ID", SqlDbType.SmallInt);
                    namespaceId.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(namespaceId);

                    SqlParameter pointId;
                    pointId = new SqlParameter("@PointID", SqlDbType.SmallInt);
                    pointId.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(pointId);

                    SqlParameter pointName;
                    pointName = new SqlParameter("@PointName", SqlDbType.NVarChar, 256);
                    pointName.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(pointName);

                    SqlParameter typeDescription;
                    typeDescription = new SqlParameter("@TypeDescription", SqlDbType.NVarChar, 150);
                    typeDescription.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(typeDescription);

                    SqlParameter transDescription;
                    transDescription = new SqlParameter("@TranCodeDescription", SqlDbType.NVarChar, 150);
                    transDescription.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(transDescription);

                    SqlParameter cardholderId;
                    cardholderId = new SqlParameter("@CardholderId", SqlDbType.BigInt);
                    cardholderId.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(cardholderId);

                    SqlParameter cardholderName;
                    cardholderName = new SqlParameter("@CardholderName", SqlDbType.NVarChar, 150);
                    cardholderName.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(cardholderName);

                    SqlParameter iconId;
                    iconId = new SqlParameter("@IconId", SqlDbType.SmallInt);
                    iconId.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(iconId);

                    SqlParameter recordTime;
                    recordTime = new SqlParameter("@RecordTime", SqlDbType.DateTime);
                    recordTime.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(recordTime);

                    SqlParameter alarmAck;
                    alarmAck = new SqlParameter("@IsAlarmAck", SqlDbType.Bit);
                    alarmAck.Direction = ParameterDirection.Output;
                    recordTransaction.Parameters.Add(alarmAck);

                    // The list is replaced here, before the command runs, so an exception during
                    // Fill leaves an empty list rather than stale triggers.
                    _associatedGlobalTriggers = new List<GlobalTrigger>();

                    DataSet outputDataSet = new DataSet();

                    // Runs the procedure through a data adapter so that both the output parameters
                    // and any result sets are captured. Fill leaves an already open connection
                    // open.
                    using (SqlDataAdapter da = new SqlDataAdapter(recordTransaction))
                    {
                        DateTime start = DateTime.Now;
                        da.Fill(outputDataSet);

                        DateTime ending = DateTime.Now;
                        TimeSpan difference = ending.Subtract(start);

                        // Seconds is only the whole-seconds part of the elapsed time. A Fill of
                        // 2.4 s gives 2 and is logged, while 1.9 s gives 1 and is not.
                        Int32 secondsToWrite = difference.Seconds;
                        if (secondsToWrite > 1)
                        {
                            // we'll adding some info around transaction and source in the database to answer as to why there maybe transactions taking a long time to record as socket monitoring events
                            AppContext.One.Logger.Log(String.Format("Writing transaction to database took {0} seconds", secondsToWrite));
                        }

                        // Copies each output into its property through SqlParamHelper. This must
                        // happen after Fill has completed, because output values are only set once
                        // the command finishes.
                        TransactionId = (Int64)SqlParamHelper.GetLong(recordTransaction.Parameters["@Transaction_ID"].Value);
                        NamespaceId = (Int16)SqlParamHelper.GetShort(recordTransaction.Parameters["@NameSpace_ID"].Value);
                        SiteId = (Int16)SqlParamHelper.GetShort(recordTransaction.Parameters["@siteID"].Value);
                        SiteName = (String)SqlParamHelper.GetString(recordTransaction.Parameters["@SiteName"].Value);
                        ChannelId = (Int16)SqlParamHelper.GetShort(recordTransaction.Parameters["@channelID"].Value);
                        ChannelName = (String)SqlParamHelper.GetString(recordTransaction.Parameters["@ChannelName"].Value);
                        ControllerName = (String)SqlParamHelper.GetString(recordTransaction.Parameters["@PanelName"].Value);
                        SourceDatabaseId = (Int16)SqlParamHelper.GetShort(recordTransaction.Parameters["@PointID"].Value);
                        SourceName = (String)SqlParamHelper.GetString(recordTransaction.Parameters["@PointName"].Value);
                        TypeDescription = (String)SqlParamHelper.GetString(recordTransaction.Parameters["@TypeDescription"].Value);
                        TranCodeDescription = (String)SqlParamHelper.GetString(recordTransaction.Parameters["@TranCodeDescription"].Value);
                        CardholderId = (Int64)SqlParamHelper.GetLong(recordTransaction.Parameters["@CardholderId"].Value);
                        CardholderName = (String)SqlParamHelper.GetString(recordTransaction.Parameters["@CardholderName"].Value);
                        IconIndex = (Int32)SqlParamHelper.GetInt(recordTransaction.Parameters["@IconId"].Value);
                        RecordTime = (DateTime)SqlParamHelper.GetDateTime(recordTransaction.Parameters["@RecordTime"].Value);
                        IsTriggeringAlarmAck = SqlParamHelper.GetBool(recordTransaction.Parameters["@IsAlarmAck"].Value, false);
                        // A procedure result of -1 marks the transaction as ignored. That flag
                        // makes the last test in UpdatePointStatusTable pass, so the point status
                        // can still be updated.
                        if (TransactionId == INVALID_TRANSACTION_ID)
                        {
                            IgnoredByUser = true;
                        }



                        // Write adds no @SystemGeneratedFlag parameter, so only one added by the
                        // subclass's CreateCommandWithParameters can match. The name comparison
                        // ignores case.
                        SystemGeneratedFlag = SystemGeneratedFlags.None;
                        foreach (SqlParameter acParam in recordTransaction.Parameters)
                        {
                            if (string.Equals(acParam.ParameterName, "@SystemGeneratedFlag", StringComparison.OrdinalIgnoreCase))
                            {
                                SystemGeneratedFlag = (SystemGeneratedFlags)SqlParamHelper.GetShort(recordTransaction.Parameters["@SystemGeneratedFlag"].Value);
                                break;
                            }
                        }

                        // For every panel except 9999, reads the @LocalTime parameter back after
                        // execution and marks it as Local kind.
                        if (PanelNumber != GLOBAL_TRIGGER_INDICATOR)
                        {
                            DateTime databaseLocalTime =
                                (DateTime)SqlParamHelper.GetDateTime(recordTransaction.Parameters["@LocalTime"].Value);

                            databaseLocalTime = DateTime.SpecifyKind(databaseLocalTime, DateTimeKind.Local);
                            LocalTransactionTime = databaseLocalTime;
                        }

                        // Global trigger rows are looked for in table 0 first, then in table 1, by
                        // checking for a GlobalTrigger_ID column. Later tables are never examined.
                        // If neither table has the column, no triggers are loaded.
                        if (outputDataSet.Tables.Count > 0)
                        {
                            DataTable triggerMatchTable = null;

                            //Keep the old logic in case global triggers data set is not the first table in the returned dataset.
                            //The list of global triggers actions.
                            if (outputDataSet.Tables[0].Columns.Contains("GlobalTrigger_ID"))
                            {
                                triggerMatchTable = outputDataSet.Tables[0];
                            }
                            else if (outputDataSet.Tables.Count > 1)
                            {
                                if (outputDataSet.Tables[1].Columns.Contains("GlobalTrigger_ID"))
                                {
                                    triggerMatchTable = outputDataSet.Tables[1];
                                }
                            }

                            if (triggerMatchTable != null)
                            {
                                foreach (DataRow dr in triggerMatchTable.Rows)
                                {
                                    GlobalTrigger gt = new GlobalTrigger();
                                    gt.GlobalTrigger_ID = SqlParamHelper.GetShort(dr["GlobalTrigger_ID"]);
                                    gt.GlobalProcedure_ID = SqlParamHelper.GetShort(dr["GlobalProcedure_ID"]);
                                    gt.GlobalActionGroup_ID = SqlParamHelper.GetShort(dr["GlobalActionGroup_ID"]);

                                    // ExecuteActionGroup is nullable, so a DBNull becomes null and
                                    // stays distinct from a stored false.
                                    if (dr["ExecuteActionGroup"] == DBNull.Value)
                                    {
                                        gt.ExecuteActionGroup = null;
                                    }
                                    else
                                    {
                                        gt.ExecuteActionGroup = SqlParamHelper.GetBool(dr["ExecuteActionGroup"], false);
                                    }

                                    gt.CodeMap = SqlParamHelper.GetLong(dr["CodeMap"]);
                                    // IsCrossController is the only field here read with true as
                                    // GetBool's second argument; the other GetBool calls pass
                                    // false.
                                    gt.IsCrossController = SqlParamHelper.GetBool(dr["IsCrossController"], true);
                                    gt.Argument1 = SqlParamHelper.GetShort(dr["Argument1"]);
                                    gt.Argument2 = SqlParamHelper.GetShort(dr["Argument2"]);
                                    gt.Argument3 = SqlParamHelper.GetShort(dr["Argument3"]);
                                    gt.Argument4 = SqlParamHelper.GetShort(dr["Argument4"]);
                                    gt.SourceType_ID = SqlParamHelper.GetShort(dr["SourceType_ID"]);
                                    gt.TransactionType_ID = SqlParamHelper.GetShort(dr["TransactionType_ID"]);
                                    gt.SourceNamespace_ID = SqlParamHelper.GetShort(dr["SourceNamespace_ID"]);
                                    gt.SourceItem_ID = SqlParamHelper.GetShort(dr["SourceItem_ID"]);
                                    gt.SCP_ID = SqlParamHelper.GetShort(dr["SCP_ID"]);
                                    gt.SCP_Trigger_Index = SqlParamHelper.GetShort(dr["SCP_Trigger_Index"]);
                                    gt.TimeZone_ID = SqlParamHelper.GetShort(dr["TimeZone_ID"]);
                                    gt.IsControllerSelectionAutomatic = SqlParamHelper.GetBool(dr["IsControllerSelectionAutomatic"], false);

                                    // Adds each trigger to the new list created before Fill, one
                                    // entry per returned row, duplicates included.
                                    AssociatedGlobalTriggers.Add(gt);
                                }
                            }
                        }
                    }
                    // Runs after the outputs are copied, because it needs NamespaceId,
                    // SourceDatabaseId and TransactionId. It is reached only when the connection
                    // was open.
                    UpdatePointStatusTable();
                }
                else
                {
                    AppContext.One.Logger.Log("Connection was unsuccessfully opened.");
                }
            }
            else
            {
                // -2 tells a null connection apart from -1, which covers both a failed open and an
                // error result from the procedure.
                TransactionId = INVALID_DB_CONNECTION;
            }

            return TransactionId;
        }

        /// <summary>
        /// Records the latest state of the transaction's source point through the
        /// ID_PointStatusUpdate procedure, once Write has filled the IDs and names.
        /// </summary>
        private void UpdatePointStatusTable()
        {
            // Skips the update when any lookup ID or the code is -1. For example, NamespaceId -1
            // returns at once. TransactionId -1 stops it only when the transaction is not marked
            // ignored.
            if ((NamespaceId == -1)
                || (SourceDatabaseId == -1)
                || (TransCode == -1)
                || (!IgnoredByUser && TransactionId == -1))
            {
                return;
            }

            // Uses its own data context on the system connection string, independent of the
            // connection passed to Write.
            using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Passes null for the two positions between ChannelId and SiteName and between
                // CardholderId and CardholderName.
                pdc.ID_PointStatusUpdate(
                                NamespaceId,
                                SourceDatabaseId,
                                (Int16)SourceType,
                                (Int16)TransType,
                                TransCode,
                                TransactionId,
                                TransactionTime,
                                SiteId,
                                ChannelId,
                                null,
                                SiteName,
                                SerialNumber,
                                ControllerName,
                                ChannelName,
                                CardholderId,
                                null,
                                CardholderName
                        );
            }
        }

        /// <summary>
        /// The base version returns the same list instance unchanged. A subclass can override it to
        /// narrow the triggers by its own conditions.
        /// </summary>
        public virtual List<GlobalTrigger> EvaluateTriggerConditions(List<GlobalTrigger> triggerList)
        {
            return triggerList;
        }
    }
}
