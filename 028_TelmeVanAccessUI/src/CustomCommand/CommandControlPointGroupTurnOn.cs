/*
 * Group turn-on override. After the permission check, it gathers the controller control points
 * under the global point and logs a user-action transaction with the group TurnOn code. It then
 * sends the turn-on mode command, with three zero arguments and the result handler.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    using TelmeVan.Access.Common;
    using TelmeVan.AccessUI.Objects.Global;

    /// <summary>Command: Group override - Turn On</summary>
    public class CommandControlPointGroupTurnOn : CustomCommandBase
    {
        /// <summary>Execute command</summary>
        public override void Execute()
        {
            if (this.CheckPermission() == false) return;

            // The as-cast gives null when PointBO is not a ControlPointGlobal.
            var pointsToAffect = CustomCommandHelper.GetControllerControlPointsToAffect(this.PointBO as ControlPointGlobal);
            AccessBO.SendUserActionTransaction(pointsToAffect, (short)ControlPointGroupOverrideTransCode.TurnOn, MercurySCPTransSrcType.SCP_TRANSACTION_SRC_CONTROL_POINT);
            // The command result goes to ResultHandler.
            bool success = this.Asi.ControlPointGlobalModeSetCommand(pointsToAffect, ControlPointCommands.CommandTurnOn, 0, 0, 0, this.ResultHandler);
        }
    }
}
