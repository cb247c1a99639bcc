/*
 * Momentarily unlocks one door, logging a user action transaction first and then sending a
 * momentary-unlock command for that reader.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandDoorMomentaryUnlock : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                ACR acr = this.PointBO as ACR;
                if (acr == null)
                {
                    // A non-ACR point returns without any message.
                    return;
                }

                TelmeVan.Access.Common.AccessBO.SendUserActionTransaction(
                    acr.ScpId,
                    acr.MercuryIndex,
                    1,
                    TelmeVan.Access.Common.MercurySCPTransSrcType.DOOR,
                    null, "", null, -1);

                short execTime = -1;    // use the ACRs current MercuryExecutionTimeout.
                // Strike, held-open and access-granted values come from the reader's own settings;
                // Convert.ToInt16 throws OverflowException for any value outside the short range,
                // and nothing here catches it.
                short strikeMaxTime = System.Convert.ToInt16(acr.StrikeMaximumTime);
                short heldOpenAlarmTime = System.Convert.ToInt16(acr.DoorHoldOpenTime);
                short enableAccessGranted = System.Convert.ToInt16(acr.PreHeldOpenAlarm);
                bool status = this.Asi.AcrMomentaryUnlockCommand(System.Convert.ToInt16(acr.ScpId), System.Convert.ToInt16(acr.MercuryIndex), execTime, strikeMaxTime, heldOpenAlarmTime, enableAccessGranted, ResultHandler);
            }
        }
    }
}
