/*
 * Pulses the control points of a control point group for a time the caller gives. After the
 * permission check it collects the group's points by controller and records a user action
 * transaction for them. It then sends one global pulse command with that time. Execute returns
 * false only when permission is refused.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    using System;
    using TelmeVan.Access.Common;
    using TelmeVan.AccessUI.Objects.Global;

    /// <summary>Command: Group override - Pulse for a specified time</summary>
    public class CommandControlPointGroupPulseCustom : CustomCommandBase
    {
        /// <summary>Execute command with the pulse time</summary>
        public override bool Execute<T>(T pulseTime)
        {
            if (this.CheckPermission() == false) return false;
            var pointsToAffect = CustomCommandHelper.GetControllerControlPointsToAffect(this.PointBO as ControlPointGlobal);
            AccessBO.SendUserActionTransaction(pointsToAffect, (short)ControlPointGroupOverrideTransCode.Pulse, MercurySCPTransSrcType.SCP_TRANSACTION_SRC_CONTROL_POINT);
            // pulseTime is generic, so Convert.ToInt32 turns it into the command's whole-number
            // time; a string "5" and a short 5 both become 5.
            bool success = this.Asi.ControlPointGlobalModeSetCommand(pointsToAffect, ControlPointCommands.CommandPulse, Convert.ToInt32(pulseTime), 0, 0, this.ResultHandler);
            return true;
        }
    }
}
