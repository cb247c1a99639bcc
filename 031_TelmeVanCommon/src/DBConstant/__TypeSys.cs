/*
 * Names the table, the create and read stored procedures, the parameters and the columns for Sys
 * transactions. Beyond the nine header parameters, the create call takes an initial transaction
 * code and an error code. It also takes current and previous values for both the primary and the
 * alternate Comm fields.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeSys
   {
      #region Table Constants
      public const string TableTypeSys = "TypeSys";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransSys = "ID_TransSysCreate";
      public const string SPReadTransSys = "ID_TransSysRead";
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
      public const string SPParamInitialTransCode = "@InitialTransCode";
      public const string SPParamErrorCode = "@Error_Code";
      public const string SPParamCurrentPrimary = "@Cur_Prim_Comm";
      public const string SPParamPreviousPrimary = "@Prev_Prim_Comm";
      public const string SPParamCurrentAlternate = "@Cur_Alt_Comm";
      public const string SPParamPreviousAlternate = "@Prev_Alt_Comm";
      #endregion
      #region Column Constants
      public const string ColumnErrorCode = "error_code";
      public const string ColumnCurrentPrimary = "current_primary_comm";
      public const string ColumnPreviousPrimary = "previous_primary_comm";
      public const string ColumnCurrentAlternate = "current_alternate_comm";
      public const string ColumnPreviousAlternate = "previous_alternate_comm";
      #endregion
   }
}
