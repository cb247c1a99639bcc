/*
 * Names the CardEncodedData table and four of its columns. The class defines no procedure or
 * parameter names.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __CardEncodedData
    {
        #region Retrieve Data
        public const string TableCardEncodedData = "CardEncodedData";
        #region Column Names
        public const string ColumnCardEncodedDataID = "CardEncodedData_ID";
        public const string ColumnEncodedData = "EncodedData";
        public const string ColumnCardID = "Card_ID";
        public const string ColumnCardholderID = "Cardholder_ID";
        #endregion
        #endregion
    }
}
