/*
 * Names the table, the create and read stored procedures, the parameters and the columns for
 * UserCmndX transactions. Beyond the nine header parameters, the record holds a user command ID, a
 * user ID, an argument count and four fixed argument slots. Each of these has a column name equal
 * to the parameter text minus the @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeUserCmndX
   {
      #region Table Constants
      public const string TableTypeUserCmndX = "TypeUserCmndX";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransUserCmndX = "ID_TransUserCmndXCreate";
      public const string SPReadTransUserCmndX = "ID_TransUserCmndXRead";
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
      public const string SPParamUserCommandID = "@UserCommandID";
      public const string SPParamUserID = "@UserID";
      /// <summary>
      /// ArgCount stands beside exactly four Arg names, so at most four arguments have a named
      /// parameter; a fifth would need new parameter and column constants.
      /// </summary>
      public const string SPParamArgCount = "@ArgCount";
      public const string SPParamArg1 = "@Arg1";
      public const string SPParamArg2 = "@Arg2";
      public const string SPParamArg3 = "@Arg3";
      public const string SPParamArg4 = "@Arg4";
      #endregion
      #region Column Constants
      /// <summary>
      /// Column names mirror the parameters above, and Transaction_ID is the only header field
      /// given a column.
      /// </summary>
      public const string ColumnTransactionID = "Transaction_ID";
      public const string ColumnUserCommandID = "UserCommandID";
      public const string ColumnUserID = "UserID";
      public const string ColumnArgCount = "ArgCount";
      public const string ColumnArg1 = "Arg1";
      public const string ColumnArg2 = "Arg2";
      public const string ColumnArg3 = "Arg3";
      public const string ColumnArg4 = "Arg4";
      #endregion
   }
}
