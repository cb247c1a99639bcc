/*
 * Holds the SysComm table, its create and read stored procedures and the nine header parameters. A
 * second set of names follows that repeats the Sys transaction's create procedure, parameters and
 * columns. The procedure text in that second set equals the create constant in the Sys transaction
 * class, so both classes lead to the same stored procedure.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeSysComm
   {
      #region Table Constants
      public const string TableTypeSysComm = "TypeSysComm";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateTransSysComm = "ID_TransSysCommCreate";
      public const string SPReadTransSysComm = "ID_TransSysCommRead";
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
      #endregion
      #region Stored Procedure Constants
      /// <summary>
      /// SPCreateTypeSys has the same text as SPCreateTransSys in the Sys transaction class,
      /// ID_TransSysCreate.
      /// </summary>
      public const string SPCreateTypeSys = "ID_TransSysCreate";
      #endregion
      #region Parameter Constants
      /// <summary>
      /// These five parameter names have the same texts as in the Sys transaction class, apart from
      /// the case of error_code.
      /// </summary>
      public const string SPParamErrorCode = "@error_code";
      public const string SPParamCurrentPrimary = "@Cur_Prim_Comm";
      public const string SPParamPreviousPrimary = "@Prev_Prim_Comm";
      public const string SPParamCurrentAlternate = "@Cur_Alt_Comm";
      public const string SPParamPreviousAlternate = "@Prev_Alt_Comm";
      #endregion
      #region Column Constants
      /// <summary>
      /// The column names are the same five lowercase names the Sys transaction class declares.
      /// </summary>
      public const string ColumnErrorCode = "error_code";
      public const string ColumnCurrentPrimary = "current_primary_comm";
      public const string ColumnPreviousPrimary = "previous_primary_comm";
      public const string ColumnCurrentAlternate = "current_alternate_comm";
      public const string ColumnPreviousAlternate = "previous_alternate_comm";
      #endregion
   }
}
