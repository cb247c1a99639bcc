/*
 * Names per-user saved application state: a read and a save procedure over rows keyed by
 * AppState_ID, holding a User_ID and a data field. The user key is spelled "User_ID" here, with an
 * underscore, while the alarm ack classes use "UserID".
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AppState
    {
        #region AppState
        public const string TableAppState = "AppState";
        public const string SPReadAppState = "ID_AppStateRead";
        public const string SPSaveAppState = "ID_AppStateSave";

        public const string SPParamAppStateID = "@AppState_ID";
        public const string SPParamUserID = "@User_ID";
        public const string SPParamAppStateData = "@AppStateData";

        public const string ColumnAppStateID = "AppState_ID";
        public const string ColumnUserID = "User_ID";
        public const string ColumnAppStateData = "AppStateData";
        #endregion
    }
}
