/*
 * Supplies the table, the create and read stored procedure names, the parameters and the columns
 * for REX transactions. The create call takes the nine header parameters plus a REX number and
 * IgnoredByUser. Column names are declared only for Transaction_ID and Rex_Number.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeREX
   {
      #region Table Constants
      public const string TableTypeREX = "TypeREX";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransREX = "ID_TransREXCreate";
      public const string SPReadTransREX = "ID_TransREXRead";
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
      public const string SPParamRexNumber = "@Rex_Number";
      public const string SPParamIgnoredByUser = "@IgnoredByUser";
      #endregion
      #region Column Constants
      public const string ColumnTransactionID = "Transaction_ID";
      public const string ColumnRexNumber = "Rex_Number";
      #endregion
   }
}
