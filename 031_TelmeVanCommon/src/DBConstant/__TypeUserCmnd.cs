/*
 * Supplies the table, the create and read stored procedure names, the parameters and the columns
 * for UserCmnd transactions, which add NumOfKeys and Keys to the nine header parameters.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeUserCmnd
   {
      #region Table Constants
      public const string TableTypeUserCmnd = "TypeUserCmnd";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransUserCmnd = "ID_TransUserCmndCreate";
      public const string SPReadTransUserCmnd = "ID_TransUserCmndRead";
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
      /// <summary>
      /// NumOfKeys and Keys are separate parameters; this class declares names only and sets no
      /// rule tying the count to the keys value.
      /// </summary>
      public const string SPParamNumOfKeys = "@NumOfKeys";
      public const string SPParamKeys = "@Keys";
      #endregion
      #region Column Constants
      public const string ColumnTransactionID = "Transaction_ID";
      public const string ColumnNumOfKeys = "NumOfKeys";
      public const string ColumnKeys = "Keys";
      #endregion
   }
}
