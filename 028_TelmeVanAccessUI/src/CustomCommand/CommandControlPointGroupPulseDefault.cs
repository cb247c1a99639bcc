/*
 * Group pulse override. After the permission check, it collects the controller control points
 * under the global point and records a user-action transaction with the group Pulse code for them.
 * Only then does it send the pulse mode command, with all three numeric arguments zero.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    using TelmeVan.Access.Common;
    using TelmeVan.AccessUI.Objects.Global;

    /// <summary>Command: Group override - Pulse with default time</summary>
    public class CommandControlPointGroupPulseDefault : CustomCommandBase
    {
        /// <summary>Execute command</summary>
        public override void Execute()
        {
            if (this.CheckPermission() == false) return;

            // The as-cast gives null when PointBO is not a ControlPointGlobal.
            var pointsToAffect = CustomCommandHelper.GetControllerControlPointsToAffect(this.PointBO as ControlPointGlobal);
            // The same point list feeds both the logged transaction and the command.
            AccessBO.SendUserActionTransaction(pointsToAffect, (short)ControlPointGroupOverrideTransCode.Pulse, MercurySCPTransSrcType.SCP_TRANSACTION_SRC_CONTROL_POINT);
            bool success = this.Asi.ControlPointGlobalModeSetCommand(pointsToAffect, ControlPointCommands.CommandPulse, 0, 0, 0, this.ResultHandler);
        }
    }
}
