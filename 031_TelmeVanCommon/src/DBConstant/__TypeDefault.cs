/*
 * Supplies the table, create and read stored procedure names and parameter names for default
 * transactions, whose parameters are only the nine header fields.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeDefault
   {
      #region Table Constants
      public const string TableTypeDefault = "TypeDefault";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransDefault = "ID_TransDefaultCreate";
      public const string SPReadTransDefault = "ID_TransDefaultRead";
      #endregion
      #region Parameter Constants
      /// <summary>
      /// These nine header names are repeated as separate constants in each transaction class, so
      /// renaming one means editing every copy.
      /// </summary>
      public const string SPParamSCPID = "@SCP_ID";
      public const string SPParamSerialNumber = "@Serial_Number";
      public const string SPParamTransTime = "@Trans_Time";
      public const string SPParamGMTTime = "@GMT_Time";
      public const string SPParamSourceTypeID = "@SourceType_ID";
      public const string SPParamSourceID = "@Source_ID";
      public const string SPParamTransactionTypeID = "@TransactionType_ID";
      public const string SPParamTranCode = "@Tran_Code";
      public const string SPParamTransactionID = "@Transaction_ID";
      #endregion
      #region Column Constants
      /// <summary>
      /// This is the only column constant; the other header fields have parameter names but no
      /// column names in this class.
      /// </summary>
      public const string ColumnTransactionID = "Transaction_ID";
      #endregion
   }
}
