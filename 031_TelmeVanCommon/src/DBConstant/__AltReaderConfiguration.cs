namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// TableReaderConfiguration here holds AltReaderConfiguration, so code that goes through this
    /// class reaches the alternate reader table whatever the field name says. Alt_Reader_Cfg_ID
    /// matches __AccessControlReader.
    /// </summary>
    public class __AltReaderConfiguration
    {
        #region AltReaderConfiguration

        ///<summary>
        ///Alt Reader table name constant.
        ///</summary>
        public const string TableReaderConfiguration = "AltReaderConfiguration";

        ///<summary>
        ///Alt Reader SPUpdate parameter Alt_Reader_Cfg_ID constant.
        ///</summary>
        public const string SPParamAltReaderCfgID = "@Alt_Reader_Cfg_ID";

        ///<summary>
        ///Alt Reader SPUpdate column Alt_Reader_Cfg_ID constant.
        ///</summary>
        public const string ColumnAltReaderCfgID = "Alt_Reader_Cfg_ID";

        #endregion
    }
}
