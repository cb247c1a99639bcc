/*
 * Names the CardAccessGroup table, five procedures and the two parameter and column names those
 * calls use. Each parameter is its column name with a leading @. All members are const strings
 * that are copied into callers at compile time.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __CardAccessGroup
    {
        #region Table
        public const string Table = "CardAccessGroup";
        #endregion

        #region Stored Procedures
        public const string SPAccessGroupBelong = "ID_CardAccessGroupBelong";
        public const string SPAccessGroupNotBelong = "ID_CardAccessGroupNotBelong";
        public const string SPAccessGroupCollectionRead = "ID_CardAccessGroupCollectionRead";
        public const string SPAccessGroupClear = "ID_CardAccessGroupClear";
        public const string SPAccessGroupCreate = "ID_CardAccessGroupCreate";
        #endregion

        #region Parameters
        public const string SPParamCardNumber = "@Card_Number";
        public const string SPParamAccessGroupId = "@AccessGroup_ID";
        #endregion

        #region Columns
        public const string ColumnAccessGroupId = "AccessGroup_ID";
        public const string ColumnCardNumber = "Card_Number";



        #endregion
    }
}
