/*
 * Names alarm acknowledgement triggers. A trigger is keyed by AlarmAckTrigger_ID and matches on
 * source type, source item, transaction type, transaction code and time period. It refers to a
 * priority level, an instruction and a sound file. Besides CRUD, the class names procedures for
 * the used transaction codes and for trigger evaluation. "@Transaction_ID" is the only parameter
 * here with no column partner.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AlarmAckTrigger
    {
        #region AlarmAckTrigger

        public const string TableAlarmAckTrigger = "AlarmAckTrigger";
        /// <summary>
        /// Create and update hold the same combined procedure string, as in the other alarm ack
        /// classes.
        /// </summary>
        public const string SPCreateAlarmAckTrigger = "ID_AlarmAckTriggerCreateUpdate";
        public const string SPReadAlarmAckTrigger = "ID_AlarmAckTriggerRead";
        public const string SPUpdateAlarmAckTrigger = "ID_AlarmAckTriggerCreateUpdate";
        public const string SPDeleteAlarmAckTrigger = "ID_AlarmAckTriggerDelete";
        public const string SPGetUsedTransactionCodes = "ID_AlarmAckGetUsedTransactionCodes";
        public const string SPEvaluateAlarmAckTriggers = "ID_AlarmAckTriggerEvaluate";
        public const string SPParamAlarmAckTriggerID = "@AlarmAckTrigger_ID";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        /// <summary>
        /// SourceItemDBID is spelled without underscores, which differs from Source_DB_ID in
        /// __AlarmAck.
        /// </summary>
        public const string SPParamSourceItemDBID = "@SourceItemDBID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTransactionCode = "@TransactionCode";
        public const string SPParamTimePeriodID = "@TimePeriod_ID";
        public const string SPParamPriorityLevelID = "@PriorityLevel_ID";
        public const string SPParamAlarmAckInstructionID = "@AlarmAckInstruction_ID";
        public const string SPParamUserID = "@UserID";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamSoundFilePath = "@SoundFile";
        public const string ColumnAlarmAckTriggerID = "AlarmAckTrigger_ID";
        public const string ColumnSourceTypeID = "SourceType_ID";
        public const string ColumnSourceItemDBID = "SourceItemDBID";
        public const string ColumnTransactionTypeID = "TransactionType_ID";
        public const string ColumnTransactionCode = "TransactionCode";
        public const string ColumnTimePeriodID = "TimePeriod_ID";
        public const string ColumnPriorityLevelID = "PriorityLevel_ID";
        public const string ColumnAlarmAckInstructionID = "AlarmAckInstruction_ID";
        public const string ColumnUserID = "UserID";
        public const string ColumnSoundFile = "SoundFile";

        #endregion
    }
}
