/*
 * Holds the create stored procedure name and parameters for security risk transactions: the nine
 * header parameters plus a floor number, with no table, read or column constants.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeSecurityRisk
   {
      #region Stored Procedure Constants
      public const string SPCreateTransSecurityRisk = "ID_TransSecurityRiskCreate";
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
      public const string SPParamFloorNumber = "@FloorNumber";
      #endregion
   }
}
