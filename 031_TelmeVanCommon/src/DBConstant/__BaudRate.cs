namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// The id is spelled BaudRate_ID, with no underscore between Baud and Rate, in both the
    /// parameter and the column.
    /// </summary>
    public class __BaudRate
    {
        #region BaudRate

        ///<summary>
        ///Baud rate table name constant.
        ///</summary>
        public const string TableBaudRate = "BaudRate";

        ///<summary>
        ///Baud rate SPRead parameter Baud_Rate_ID constant.
        ///</summary>
        public const string SPParamBaudRateID = "@BaudRate_ID";

        ///<summary>
        ///Baud rate SPRead column Baud_Rate_ID constant.
        ///</summary>
        public const string ColumnBaudRateID = "BaudRate_ID";

        #endregion
    }
}
