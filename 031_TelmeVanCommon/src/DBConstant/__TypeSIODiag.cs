/*
 * Names the table, the create and read stored procedures, the parameters and the columns for
 * SIODiag transactions. Beyond the nine header parameters, the record carries a message length and
 * a character buffer, and each of these has a column name equal to the parameter text without the
 * @.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeSIODiag
   {
      #region Table Constants
      public const string TableTypeSIODiag = "TypeSIODiag";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransSIODiag = "ID_TransSIODiagCreate";
      public const string SPReadTransSIODiag = "ID_TransSIODiagRead";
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
      /// LengthofMessage keeps a lowercase "of" in both the parameter and the column, so the names
      /// must be typed exactly as declared.
      /// </summary>
      public const string SPParamLengthofMessage = "@LengthofMessage";
      public const string SPParamCharBuffer = "@CharBuffer";
      #endregion
      #region Column Constants
      public const string ColumnTransactionID = "Transaction_ID";
      public const string ColumnLengthofMessage = "LengthofMessage";
      public const string ColumnCharBuffer = "CharBuffer";
      #endregion
   }
}
