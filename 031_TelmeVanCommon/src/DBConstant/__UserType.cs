/*
 * Holds the UserType table name and the parameter and column names for its ID, name and
 * description, with no stored procedure names declared.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __UserType
   {
      #region Table Constants
      public const string TableUserType = "UserType";
      #endregion
      #region Parameter Constants
      public const string SPParamUserTypeID = "@UserType_ID";
      public const string SPParamName = "@Name";
      public const string SPParamDescription = "@Description";
      #endregion
      #region Column Constants
      public const string ColumnUserTypeID = "UserType_ID";
      public const string ColumnName = "Name";
      public const string ColumnDescription = "Description";
      #endregion
   }
}
