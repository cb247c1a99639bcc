namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// The table name AntipassbackMode has no underscores, while the id is Anti_Passback_Mode_ID,
    /// the same string __AccessControlReader uses for its parameter and column.
    /// </summary>
    public class __AntipassbackMode
    {
        #region AntipassbackMode

        ///<summary>
        ///Antipass table name constant.
        ///</summary>
        public const string TableAntipassbackMode = "AntipassbackMode";

        ///<summary>
        ///Antipass SPUpdate parameter Anti_Passback_Mode_ID constant.
        ///</summary>
        public const string SPParamAntiPassbackModeID = "@Anti_Passback_Mode_ID";

        ///<summary>
        ///Antipass SPUpdate column Anti_Passback_Mode_ID constant.
        ///</summary>
        public const string ColumnAntiPassbackModeID = "Anti_Passback_Mode_ID";

        #endregion
    }
}
