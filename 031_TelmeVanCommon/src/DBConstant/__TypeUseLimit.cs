/*
 * Supplies the table, the create and read stored procedure names, the parameters and the columns
 * for UseLimit transactions, which add a use count and a cardholder value to the nine header
 * parameters.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeUseLimit
   {
      #region Table Constants
      public const string TableTypeUseLimit = "TypeUseLimit";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransUseLimit = "ID_TransUseLimitCreate";
      public const string SPReadTransUseLimit = "ID_TransUseLimitRead";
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
      public const string SPParamUseCount = "@Use_Count";
      public const string SPParamCardholderID = "@Card_Number";
      #endregion
      #region Column Constants
      /// <summary>
      /// Read results are given names for the transaction key, the use count and a Cardholder_ID
      /// column.
      /// </summary>
      public const string ColumnTransactionID = "Transaction_ID";
      public const string ColumnUseCount = "Use_Count";
      public const string ColumnCardholderID = "Cardholder_ID";
      #endregion
   }
}
