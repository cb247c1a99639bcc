/*
 * Pulses one control point for its own configured default time. Once permission is granted, it
 * logs a local override pulse transaction addressed by controller and Mercury index. It sends the
 * pulse by the point's database ID and passes the send result to FinalizeCommandExecution.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    using TelmeVan.Access.Common;

    /// <summary>Command: Local override - Pulse for the control point's default time</summary>
    public class CommandControlPointPulseDefault : CustomCommandBase
    {
        /// <summary>Execute command</summary>
        public override void Execute()
        {
            if (this.CheckPermission())
            {
                // PointBO must be a ControlPoint here; the as cast yields null for any other
                // object.
                ControlPoint controlPoint = (this.PointBO as ControlPoint);
                AccessBO.SendUserActionTransaction(controlPoint.SCP_ID, controlPoint.MercuryIndex, (short)ControlPointLocalOverrideTransCode.Pulse, MercurySCPTransSrcType.SCP_TRANSACTION_SRC_CONTROL_POINT);
                bool success = this.Asi.ControlPointPulse(controlPoint.ControlPoint_ID, controlPoint.DefaultPulse, this.ResultHandler);
                this.FinalizeCommandExecution(success);
            }
        }
    }
}
