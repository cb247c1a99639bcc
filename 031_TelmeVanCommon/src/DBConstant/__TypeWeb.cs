/*
 * Holds only the name of the stored procedure that creates Web transactions.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeWeb
   {
      #region Stored Procedure Constants
      public const string SPCreateTransWeb = "ID_TransWebCreate";
      #endregion
   }
}
