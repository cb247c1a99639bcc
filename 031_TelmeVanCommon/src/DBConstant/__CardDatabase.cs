/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Groups the database names for CardDatabase rows: the table, create, read, update, delete and
    /// lookup procedure names, the parameters they bind and the result columns. Because these are
    /// const strings compiled into every caller, renaming a database object means changing the
    /// value here and rebuilding each assembly that uses it.
    /// </summary>
    public class __CardDatabase
    {
        #region Retrieve Data
        public const string TableCardDatabase = "CardDatabase";
        public const string SPCreateCardDatabase = "ID_CardDatabaseCreate";
        public const string SPReadCardDatabase = "ID_CardDatabaseRead";
        public const string SPUpdateCardDatabase = "ID_CardDatabaseUpdate";
        public const string SPDeleteCardDatabase = "ID_CardDatabaseDelete";
        /// <summary>
        /// The lookup name sits beside the four create, read, update and delete names. Which
        /// columns it returns is set by the procedure, not by this class.
        /// </summary>
        public const string SPLookupCardDatabase = "ID_CardDatabaseLookup";
        #region Parameter
        /// <summary>
        /// Each of the twenty parameter names below is its column name from the Column Names region
        /// with a leading @. When one side of a pair changes, change the other to match.
        /// </summary>
        public const string SPParamCardDatabaseID = "@CardDatabase_ID";
        public const string SPParamNumberOfCards = "@NumberOfCards";
        public const string SPParamAccessLevelsPerCard = "@AccessLevelsPerCard";
        public const string SPParamPinDigits = "@PinDigits";
        public const string SPParamStoreIssueCode = "@StoreIssueCode";
        public const string SPParamStoreAntipassbackLoc = "@StoreAntipassbackLoc";
        public const string SPParamStoreActivationDate = "@StoreActivationDate";
        public const string SPParamStoreExpirationDate = "@StoreExpirationDate";
        public const string SPParamStoreVacationDate = "@StoreVacationDate";
        public const string SPParamStoreUpgradeDate = "@StoreUpgradeDate";
        public const string SPParamNumberOfUserLevels = "@NumberOfUserLevels";
        public const string SPParamStoreUseLimit = "@StoreUseLimit";
        public const string SPParamSupportTimedAntipassback = "@SupportTimedAntipassback";
        public const string SPParamPrecisionAccessTimezones = "@PrecisionAccessTimezones";
        public const string SPParamStoreAssetGroups = "@StoreAssetGroups";
        public const string SPParamHostResponseTimeout = "@HostResponseTimeout";
        public const string SPParamMxmUserType = "@MxmUserType";
        public const string SPParamUserDefined = "@UserDefined";
        public const string SPParamEncodedCardLength = "@EncodedCardLength";
        public const string SPParamAccessExceptionList = "@AccessExceptionList";
        #endregion
        #region Column Names
        /// <summary>
        /// These are the keys for reading result rows. Unlike the parameters, their values have no
        /// @.
        /// </summary>
        public const string ColumnCardDatabaseID = "CardDatabase_ID";
        public const string ColumnNumberOfCards = "NumberOfCards";
        public const string ColumnAccessLevelsPerCard = "AccessLevelsPerCard";
        public const string ColumnPinDigits = "PinDigits";
        public const string ColumnStoreIssueCode = "StoreIssueCode";
        public const string ColumnStoreAntipassbackLoc = "StoreAntipassbackLoc";
        public const string ColumnStoreActivationDate = "StoreActivationDate";
        public const string ColumnStoreExpirationDate = "StoreExpirationDate";
        public const string ColumnStoreVacationDate = "StoreVacationDate";
        public const string ColumnStoreUpgradeDate = "StoreUpgradeDate";
        public const string ColumnNumberOfUserLevels = "NumberOfUserLevels";
        public const string ColumnStoreUseLimit = "StoreUseLimit";
        public const string ColumnSupportTimedAntipassback = "SupportTimedAntipassback";
        public const string ColumnPrecisionAccessTimezones = "PrecisionAccessTimezones";
        public const string ColumnStoreAssetGroups = "StoreAssetGroups";
        public const string ColumnHostResponseTimeout = "HostResponseTimeout";
        public const string ColumnMxmUserType = "MxmUserType";
        public const string ColumnUserDefined = "UserDefined";
        public const string ColumnEncodedCardLength = "EncodedCardLength";
        public const string ColumnAccessExceptionList = "AccessExceptionList";
        public const string ColumnName = "Name";
        #endregion


        #endregion
    }
}
