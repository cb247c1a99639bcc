/*
 * Names the UserGroup table, its create, delete, lookup and lookup-not-in stored procedures, and
 * the user and group parameter and column names.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __UserGroup
   {
      #region Table Constants
      public const string TableUserGroup = "UserGroup";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateUserGroup = "ID_UserGroupCreate";
      public const string SPDeleteUserGroup = "ID_UserGroupDelete";
      public const string SPLookupUserGroup = "ID_UserGroupLookup";
      public const string SPLookupUserGroupNotIn = "ID_UserGroupLookupNotIn";
      #endregion
      #region Parameter Constants
      public const string SPParamUserID = "@User_ID";
      public const string SPParamGroupID = "@Group_ID";
      #endregion
      #region Column Constants
      public const string ColumnUserID = "User_ID";
      public const string ColumnGroupID = "group_id";
      #endregion
   }
}
