/*
 * Supplies the table name, the create and read stored procedure names, the parameters and the
 * single column constant for procedure transactions. Besides the nine header parameters, the
 * create call takes IsGlobal and IgnoredByUser.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeProcedure
   {
      #region Table Constants
      public const string TableTypeProcedure = "TypeProcedure";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransProcedure = "ID_TransProcedureCreate";
      public const string SPReadTransProcedure = "ID_TransProcedureRead";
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
      public const string SPParamIsGlobal = "@IsGlobal";
      /// <summary>
      /// IgnoredByUser is declared with the same text in the Cos door, Cos elevator and REX
      /// classes, so a rename means changing each copy.
      /// </summary>
      public const string SPParamIgnoredByUser = "@IgnoredByUser";
      #endregion
      #region Column Constants
      public const string ColumnTransactionID = "Transaction_ID";
      #endregion
   }
}
