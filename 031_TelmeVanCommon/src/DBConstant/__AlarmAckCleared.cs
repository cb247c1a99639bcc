/*
 * Names the table of cleared-alarm reasons (ID, name, description) and its procedures.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AlarmAckCleared
    {
        #region AlarmAckCleared

        public const string TableAlarmAckCleared = "AlarmAckCleared";
        /// <summary>
        /// The create and update constants hold the same string, so both calls reach one procedure.
        /// Changing only one of them would send the two calls to different procedures.
        /// </summary>
        public const string SPCreateAlarmAckCleared = "ID_AlarmAckClearedCreateUpdate";
        public const string SPReadAlarmAckCleared = "ID_AlarmAckClearedRead";
        public const string SPUpdateAlarmAckCleared = "ID_AlarmAckClearedCreateUpdate";
        public const string SPDeleteAlarmAckCleared = "ID_AlarmAckClearedDelete";
        public const string SPParamAckClearedID = "@AckCleared_ID";
        public const string SPParamName = "@Name";
        public const string SPParamDescription = "@Description";
        public const string ColumnAckClearedID = "AckCleared_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";

        #endregion
    }
}
