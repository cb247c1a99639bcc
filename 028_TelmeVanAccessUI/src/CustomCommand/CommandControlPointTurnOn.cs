/*
 * Turns one control point on as a local override. After the permission check, it records the user
 * action transaction by controller and Mercury index. It then sends the on command by the point's
 * database ID and passes its result to FinalizeCommandExecution.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    using TelmeVan.Access.Common;

    /// <summary>Command: Local override - Turn On</summary>
    public class CommandControlPointTurnOn : CustomCommandBase
    {
        /// <summary>Execute command</summary>
        public override void Execute()
        {
            if (this.CheckPermission())
            {
                ControlPoint controlPoint = (this.PointBO as ControlPoint);
                AccessBO.SendUserActionTransaction(controlPoint.SCP_ID, controlPoint.MercuryIndex, (short)ControlPointLocalOverrideTransCode.TurnOn, MercurySCPTransSrcType.SCP_TRANSACTION_SRC_CONTROL_POINT);
                bool success = this.Asi.ControlPointOn(controlPoint.ControlPoint_ID, this.ResultHandler);
                this.FinalizeCommandExecution(success);
            }
        }
    }
}
