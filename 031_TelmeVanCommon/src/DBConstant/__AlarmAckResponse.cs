/*
 * Names saved alarm acknowledgement responses, keyed by source type and transaction type. They
 * have the same shape as __AlarmAckInstruction, with ResponseData in place of InstructionData.
 * Create and update share one procedure string.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AlarmAckResponse
    {
        #region AlarmAckResponse

        public const string TableAlarmAckResponse = "AlarmAckResponse";
        public const string SPCreateAlarmAckResponse = "ID_AlarmAckResponseCreateUpdate";
        public const string SPReadAlarmAckResponse = "ID_AlarmAckResponseRead";
        public const string SPUpdateAlarmAckResponse = "ID_AlarmAckResponseCreateUpdate";
        public const string SPDeleteAlarmAckResponse = "ID_AlarmAckResponseDelete";
        public const string SPLookupAlarmAckResponse = "ID_AlarmAckResponseLookup";
        /// <summary>
        /// The key's text matches SPParamAlarmAckResponseID in __AlarmAckNote, so a response ID
        /// read here can be passed straight into a note call.
        /// </summary>
        public const string SPParamAlarmAckResponseID = "@AlarmAckResponse_ID";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamResponseData = "@ResponseData";
        public const string SPParamUserID = "@UserID";
        public const string ColumnAlarmAckResponseID = "AlarmAckResponse_ID";
        public const string ColumnSourceTypeID = "SourceType_ID";
        public const string ColumnTransactionTypeID = "TransactionType_ID";
        public const string ColumnResponseData = "ResponseData";
        public const string ColumnUserID = "UserID";

        #endregion
    }
}
