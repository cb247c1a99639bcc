/*
 * Holds the create stored procedure name for Cos elevator transactions and three parameter names,
 * and repeats none of the nine header parameter names its siblings declare.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __TypeCosElevator
   {
      #region Stored Procedure Constants
      public const string SPCreateTransCosElevator = "ID_TransCosElevatorCreate";
      #endregion
      #region Parameter Constants
      public const string SPParamFloorNumber = "@FloorNumber";
      public const string SPParamPrevFloorStatus = "@PrevFloorStatus";
      public const string SPParamIgnoredByUser = "@IgnoredByUser";
      #endregion
   }
}
