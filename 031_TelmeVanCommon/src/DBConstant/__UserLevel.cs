/*
 * Names the UserLevel table, its create, read, delete, lookup and collection lookup stored
 * procedures, and the UserLevel_ID parameter and column.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __UserLevel
   {
      #region Table Constants
      /// <summary>
      /// Table and TableUserLevel hold the same text, so either constant gives the table name, and
      /// a rename must change both.
      /// </summary>
      public const string Table = "UserLevel";
      public const string TableUserLevel = "UserLevel";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateUserLevel = "ID_UserLevelCreate";
      public const string SPReadUserLevel = "ID_UserLevelRead";
      public const string SPDeleteUserLevel = "ID_UserLevelDelete";
      public const string SPLookupUserLevel = "ID_UserLevelLookup";
      public const string SPCollectionLookupUserLevel = "ID_UserLevelCollectionLookup";
      #endregion
      #region Parameter Constants
      public const string SPParamUserLevelID = "@UserLevel_ID";
      #endregion
      #region Column Constants
      public const string ColumnUserLevelID = "UserLevel_ID";
      #endregion
   }
}
