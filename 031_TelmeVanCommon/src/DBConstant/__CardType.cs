/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Holds the CardType table name, its lookup procedure, the ID parameter and three columns. The
    /// ID parameter is ColumnCardTypeID with a leading @.
    /// </summary>
    public class __CardType
    {
        #region Retrieve Data
        public const string TableCardType = "CardType";
        public const string SPLookupCardType = "ID_CardTypeLookup";

        #region Parameter
        public const string SPParamCardTypeID = "@CardType_ID";
        #endregion
        #region Column Names
        public const string ColumnCardTypeID = "CardType_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";


        #endregion
        #endregion
    }
}
