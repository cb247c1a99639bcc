/*
 * Local turn-off override for a single control point. If permission is granted, it logs a
 * user-action transaction, asks Asi to turn the point off, and passes the success flag to
 * FinalizeCommandExecution.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    using TelmeVan.Access.Common;

    /// <summary>Command: Local override - Turn Off</summary>
    public class CommandControlPointTurnOff : CustomCommandBase
    {
        /// <summary>Execute command</summary>
        public override void Execute()
        {
            if (this.CheckPermission())
            {
                // PointBO must be a ControlPoint, since the as-cast gives null for other types.
                ControlPoint controlPoint = (this.PointBO as ControlPoint);
                // The transaction names the point by SCP_ID and MercuryIndex.
                AccessBO.SendUserActionTransaction(controlPoint.SCP_ID, controlPoint.MercuryIndex, (short)ControlPointLocalOverrideTransCode.TurnOff, MercurySCPTransSrcType.SCP_TRANSACTION_SRC_CONTROL_POINT);
                // The command names the point by ControlPoint_ID instead.
                bool success = this.Asi.ControlPointOff(controlPoint.ControlPoint_ID, this.ResultHandler);

                this.FinalizeCommandExecution(success);
            }
        }
    }
}
