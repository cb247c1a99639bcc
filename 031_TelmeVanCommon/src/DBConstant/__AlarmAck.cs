/*
 * Names the alarm acknowledgement table and its procedures. The parameters cover one ack record:
 * its transaction, trigger, priority, ack and cleared times in local and GMT form, the
 * acknowledging and clearing users, and a cleared reason ID. The column list is wider. It also
 * names site, channel, SCP, source, transaction type, card holder and floor fields, and the
 * who-acknowledged and who-cleared names. Those have no parameter partner, so they are only read
 * back from result rows by these names.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AlarmAck
    {
        #region AlarmAck

        public const string TableAlarmAck = "AlarmAck";
        /// <summary>
        /// The create constant names a combined create-and-update procedure, and this class has no
        /// separate update constant. The transaction-level update is its own procedure.
        /// </summary>
        public const string SPCreateAlarmAck = "ID_AlarmAckCreateUpdate";
        public const string SPReadAlarmAck = "ID_AlarmAckRead";
        public const string SPTransReadAlarmAck = "ID_AlarmAckTransRead";
        public const string SPTranUpdateAlarmAck = "ID_AlarmAckTranUpdate";
        public const string SPParamAlarmAckID = "@AlarmAck_ID";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamAlarmAckTriggerID = "@AlarmAckTrigger_ID";
        public const string SPParamPriorityID = "@Priority_ID";
        /// <summary>
        /// Each time is stored twice, as a local and a GMT value. The parameters and columns come
        /// in matching pairs for both the ack and the cleared time.
        /// </summary>
        public const string SPParamAckDateTime = "@AckDateTime";
        public const string SPParamAckGMTDateTime = "@AckGMTDateTime";
        public const string SPParamClearedDateTime = "@ClearedDateTime";
        public const string SPParamClearedGMTDateTime = "@ClearedGMTDateTime";
        public const string SPParamUserID = "@UserID";
        public const string SPParamClearedUserID = "@ClearedUserID";
        public const string SPParamAckClearedID = "@AckCleared_ID";
        /// <summary>
        /// These three parameters are spelled without underscores, while their columns are
        /// SourceType_ID, Source_DB_ID and TransactionType_ID. Here, adding "@" to a column name
        /// does not give the parameter name.
        /// </summary>
        public const string SPParamSourceTypeID = "@SourceTypeID";
        public const string SPParamSourceDBID = "@SourceDBID";
        public const string SPParamTransTypeID = "@TransTypeID";
        public const string SPParamTransactionRequiresAcknowledgement = "@TransactionRequiresAcknowledgement";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnAlarmAckID = "AlarmAck_ID";
        /// <summary>
        /// AlarmAckTransaction_ID is a different column from Transaction_ID, and rows carry both
        /// names.
        /// </summary>
        public const string ColumnAlarmAckTransactionID = "AlarmAckTransaction_ID";
        public const string ColumnAlarmAckTriggerID = "AlarmAckTrigger_ID";
        public const string ColumnPriorityID = "Priority_ID";
        public const string ColumnPriorityLevelName = "PriorityLevelName";
        /// <summary>
        /// The column uses "Level_ID", while ColumnPriorityID above uses "Priority_ID", so the two
        /// priority columns differ in more than their prefix.
        /// </summary>
        public const string ColumnAlarmAckPriorityLevel_ID = "AlarmAckPriorityLevel_ID";
        public const string ColumnAlarmAckPriorityLevelName = "AlarmAckPriorityLevelName";
        public const string ColumnAckDateTime = "AckDateTime";
        public const string ColumnAckGMTDateTime = "AckGMTDateTime";
        public const string ColumnClearedDateTime = "ClearedDateTime";
        public const string ColumnClearedGMTDateTime = "ClearedGMTDateTime";
        public const string ColumnUserID = "UserID";
        public const string ColumnClearedUserID = "ClearedUserID";
        public const string ColumnClearedBy = "ClearedBy";
        public const string ColumnClearedByFullName = "ClearedByFullName";
        public const string ColumnAcknowledgedBy = "AcknowledgedBy";
        public const string ColumnAcknowledgedByFullName = "AcknowledgedByFullName";
        public const string ColumnAckClearedID = "AckCleared_ID";
        public const string ColumnSITEID = "SITE_ID";
        public const string ColumnSITEName = "SITE_Name";
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnChannelName = "Channel_Name";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnSCPName = "SCP_Name";
        public const string ColumnSerialNumber = "Serial_Number";
        public const string ColumnTransTime = "Trans_Time";
        public const string ColumnGMTTime = "GMT_Time";
        public const string ColumnRecordTime = "Record_Time";
        public const string ColumnSourceTypeID = "SourceType_ID";
        public const string ColumnSourceID = "Source_ID";
        public const string ColumnSourceDBID = "Source_DB_ID";
        public const string ColumnSourceName = "Source_Name";
        public const string ColumnTransactionTypeID = "TransactionType_ID";
        public const string ColumnTranCode = "Tran_Code";
        public const string ColumnSourceDescription = "SourceDescription";
        public const string ColumnTypeDescription = "TypeDescription";
        public const string ColumnTranCodeDescription = "TranCodeDescription";
        public const string ColumnNameSpaceID = "NameSpace_ID";
        public const string ColumnCardHolderID = "CardHolder_ID";
        public const string ColumnCardNumber = "Card_Number";
        public const string ColumnCardHolderName = "CardHolder_Name";
        public const string ColumnFloorNumber = "FloorNumber";
        public const string ColumnFloorName = "FloorName";
        /// <summary>
        /// The identifier is Notified, but the column value is UserHasBeenNotified; only the value
        /// matters to the database.
        /// </summary>
        public const string ColumnNotified = "UserHasBeenNotified";

        #endregion
    }
}
