/*
 * Names the table, the create and read stored procedures, the parameters and the columns for user
 * action transactions. Beyond the nine header parameters, the create call takes a user ID, a
 * computer name, a reason and a floor number. Each of these has a column name equal to the
 * parameter text without the @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeUserAction
   {
      #region Table Constants
      public const string TableTypeUserAction = "TypeUserAction";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransUserAction = "ID_TransUserActionCreate";
      public const string SPReadTransUserAction = "ID_TransUserActionRead";
      #endregion
      #region Parameter Constants
      public const string SPParamSCPID = "@SCP_ID";
      public const string SPParamSerialNumber = "@Serial_Number";
      public const string SPParamTransTime = "@Trans_Time";
      public const string SPParamGMTTime = "@GMT_Time";
      public const string SPParamSourceTypeID = "@SourceType_ID";
      public const string SPParamSourceID = "@Source_ID";
      public const string SPParamTransactionTypeID = "@TransactionType_ID";
      public const string SPParamTranCode = "@Tran_Code";
      public const string SPParamTransactionID = "@Transaction_ID";
      public const string SPParamUserID = "@User_ID";
      public const string SPParamComputerName = "@Computer_Name";
      public const string SPParamReason = "@Reason";
      public const string SPParamFloorNumber = "@FloorNumber";
      #endregion
      #region Column Constants
      public const string ColumnTransactionID = "Transaction_ID";
      public const string ColumnUserID = "User_ID";
      public const string ColumnComputerName = "Computer_Name";
      public const string ColumnReason = "Reason";
      public const string ColumnFloorNumber = "FloorNumber";
      #endregion
   }
}
