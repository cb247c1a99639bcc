/*
 * Names the stored procedure that creates a check-in transaction and the parameters passed to it:
 * the nine header parameters its sibling transaction classes also declare, plus a card number,
 * with no table or column names.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeCheckIn
   {
      #region Stored Procedure Constants
      /// <summary>
      /// Because these are public const strings, each value is copied at compile time into every
      /// assembly that references it, so a changed value reaches a caller only after that caller is
      /// rebuilt.
      /// </summary>
      public const string SPCreateTransCheckIn = "ID_TransCheckInCreate";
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
      public const string SPParamCardNumber = "@CardNumber";
      #endregion
   }
}
