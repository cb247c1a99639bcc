namespace TelmeVan.AccessUI.CustomCommand
{
    using System;
    using TelmeVan.Access.Common;

    /// <summary>UI command: Local override - Pulse for a specified time</summary>
    public class CommandControlPointPulseCustom : CustomCommandBase
    {
        /// <summary>Execute command with parameter</summary>
        /// <typeparam name="T">Type of a parameter</typeparam>
        /// <param name="pulseTime">Pulse parameter</param>
        /// <returns>True - command executed.</returns>
        public override bool Execute<T>(T pulseTime)
        {
            bool bResult = false;
            // The method returns false only when permission is denied; once the command is
            // attempted it returns true even if the send failed.
            if (this.CheckPermission())
            {
                // A PointBO that is not a ControlPoint becomes null, and the next line would then
                // throw NullReferenceException.
                ControlPoint controlPoint = this.PointBO as ControlPoint;
                AccessBO.SendUserActionTransaction(controlPoint.SCP_ID, controlPoint.MercuryIndex, (short)ControlPointLocalOverrideTransCode.Pulse, MercurySCPTransSrcType.SCP_TRANSACTION_SRC_CONTROL_POINT);
                // Convert.ToInt32 throws for values that cannot be converted or are outside the
                // Int32 range, after the action has already been recorded.
                bool success = this.Asi.ControlPointPulse(controlPoint.ControlPoint_ID, Convert.ToInt32(pulseTime), this.ResultHandler);

                // Runs for both success and failure so the base class can finish the command
                // either way.
                this.FinalizeCommandExecution(success);
                bResult = true;
            }

            return bResult;
        }
    }
}
