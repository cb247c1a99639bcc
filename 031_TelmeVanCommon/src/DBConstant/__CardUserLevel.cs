/*
 * Names the CardUserLevel table, its four columns, three procedure names and four parameters. The
 * parameters do not all mirror the columns: @UserLevelID pairs with UserLevel_ID, and @CardNumber
 * pairs with Card_Number. @CardNumber also differs from the @Card_Number used in __Card and
 * __CardAccessGroup.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __CardUserLevel
    {
        #region Retrieve Data
        public const string Table = "CardUserLevel";
        #region Column Names
        public const string ColumnUserLevel = "UserLevel_ID";
        public const string ColumnCardNumber = "Card_Number";
        public const string ColumnSlotNumber = "SlotNumber";
        public const string ColumnUserLevelValue = "UserLevelValue";
        #endregion

        #region storedprocedures
        public const string SPCardUserLevelCreate = "ID_CardUserLevelCreate";
        public const string SPCardUserLevelClear = "ID_CardUserLevelClear";
        public const string SPCardUserLevelBelong = "ID_CardUserLevelBelong";
        #endregion

        #region parameters
        public const string SPParamUserLevelID = "@UserLevelID";
        public const string SPParamCardNumber = "@CardNumber";
        public const string SPParamSlotNumber = "@SlotNumber";
        public const string SPParamUserLevelValue = "@UserLevelValue";
        #endregion
        #endregion
    }
}
