/*
 * Gathers the database names for Cos door transactions: the table, the create and read stored
 * procedures, the parameters the create call takes and the columns a read returns. Parameter names
 * carry an @ prefix and column names do not. Several pairs also differ beyond that prefix, so each
 * side must be looked up through its own constant.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeCosDoor
   {
      #region Table Constants
      public const string TableTypeCosDoor = "TypeCosDoor";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransCosDoor = "ID_TransCosDoorCreate";
      public const string SPReadTransCosDoor = "ID_TransCosDoorRead";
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
      /// InitialTransCode is an extra header-style parameter that this class and the Sys
      /// transaction class both declare with the same text.
      /// </summary>
      public const string SPParamInitialTransCode = "@InitialTransCode";
      public const string SPParamTypeCosDoorDoorStatus = "@Door_Status";
      public const string SPParamTypeCosDoorApStatus = "@AP_Status";
      public const string SPParamTypeCosDoorDoorStatusPrior = "@Door_Prior";
      public const string SPParamTypeCosDoorApStatusPrior = "@AP_Prior";
      public const string SPParamIgnoredByUser = "@IgnoredByUser";
      #endregion
      #region Column Constants
      public const string ColumnTransactionID = "Transaction_ID";
      public const string ColumnTypeCosDoorApStatusPrior = "AccessPointStatusPrior";
      public const string ColumnTypeCosDoorApStatus = "AccessPointStatus";
      public const string ColumnTypeCosDoorDoorStatusPrior = "DoorStatusPrior";
      public const string ColumnTypeCosDoorDoorStatus = "DoorStatus";
      #endregion
   }
}
