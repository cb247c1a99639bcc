/*
 * Names alarm acknowledgement instructions. Each is tied to a source type and a transaction type
 * and holds instruction data and a user ID. Create and update share one procedure name, and a
 * separate lookup procedure is named.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AlarmAckInstruction
    {
        #region AlarmAckInstruction

        public const string TableAlarmAckInstruction = "AlarmAckInstruction";
        public const string SPCreateAlarmAckInstruction = "ID_AlarmAckInstructionCreateUpdate";
        public const string SPReadAlarmAckInstruction = "ID_AlarmAckInstructionRead";
        public const string SPUpdateAlarmAckInstruction = "ID_AlarmAckInstructionCreateUpdate";
        public const string SPDeleteAlarmAckInstruction = "ID_AlarmAckInstructionDelete";
        public const string SPLookupAlarmAckInstruction = "ID_AlarmAckInstructionLookup";
        public const string SPParamAlarmAckInstructionID = "@AlarmAckInstruction_ID";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamInstructionData = "@InstructionData";
        public const string SPParamUserID = "@UserID";
        public const string ColumnAlarmAckInstructionID = "AlarmAckInstruction_ID";
        public const string ColumnSourceTypeID = "SourceType_ID";
        public const string ColumnTransactionTypeID = "TransactionType_ID";
        public const string ColumnInstructionData = "InstructionData";
        public const string ColumnUserID = "UserID";

        #endregion
    }
}
