/*
 * Names notes attached to an alarm acknowledgement. A note is linked to its ack by AlarmAck_ID,
 * the same text as in __AlarmAck. It stores its time in local and GMT form, its note data, a user
 * ID, and a UsedSavedAlarmAckResponse field beside a reference to AlarmAckResponse_ID.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AlarmAckNote
    {
        #region AlarmAckNote

        public const string TableAlarmAckNote = "AlarmAckNote";
        /// <summary>
        /// Create and update hold the same procedure string. The get-all-notes procedure is the one
        /// whose name refers to the parent alarm, and it is passed SPParamAlarmAckID.
        /// </summary>
        public const string SPCreateAlarmAckNote = "ID_AlarmAckNoteCreateUpdate";
        public const string SPReadAlarmAckNote = "ID_AlarmAckNoteRead";
        public const string SPUpdateAlarmAckNote = "ID_AlarmAckNoteCreateUpdate";
        public const string SPDeleteAlarmAckNote = "ID_AlarmAckNoteDelete";
        public const string SPGetAllNotesForAlarmAlarmAckNote = "ID_AlarmAckNoteGetAllNotesForAlarm";
        public const string SPParamAlarmAckNoteID = "@AlarmAckNote_ID";
        public const string SPParamAlarmAckID = "@AlarmAck_ID";
        public const string SPParamNoteDateTime = "@NoteDateTime";
        public const string SPParamNoteGMTDateTime = "@NoteGMTDateTime";
        public const string SPParamUsedSavedAlarmAckResponse = "@UsedSavedAlarmAckResponse";
        public const string SPParamAlarmAckResponseID = "@AlarmAckResponse_ID";
        public const string SPParamNoteData = "@NoteData";
        public const string SPParamUserID = "@UserID";
        public const string ColumnAlarmAckNoteID = "AlarmAckNote_ID";
        public const string ColumnAlarmAckID = "AlarmAck_ID";
        public const string ColumnNoteDateTime = "NoteDateTime";
        public const string ColumnNoteGMTDateTime = "NoteGMTDateTime";
        public const string ColumnUsedSavedAlarmAckResponse = "UsedSavedAlarmAckResponse";
        /// <summary>
        /// This value matches __AlarmAckResponse.ColumnAlarmAckResponseID, so a note's stored
        /// response ID can be matched against that table by the same column name.
        /// </summary>
        public const string ColumnAlarmAckResponseID = "AlarmAckResponse_ID";
        public const string ColumnNoteData = "NoteData";
        public const string ColumnUserID = "UserID";

        #endregion
    }
}
