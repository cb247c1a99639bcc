/*
 * Momentarily unlocks every door in a door group: after the permission check it logs a user action
 * transaction and sends one group momentary-unlock command to the same controller-to-doors map.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandDoorGroupMomentaryUnlock : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                // The destination doors happen to be the same as the source doors for this command.
                System.Collections.Generic.Dictionary<short, System.Collections.Generic.List<short>> hshDoors =
                    CustomCommandHelper.GetControllerDoorsToAffect(this.PointBO as TelmeVan.AccessUI.Objects.Global.DoorGroup);
                TelmeVan.Access.Common.AccessBO.SendUserActionTransaction(
                    hshDoors,
                    1,
                    TelmeVan.Access.Common.MercurySCPTransSrcType.DOOR, null, "", null, -1);

                short execTime = -1;    // use the ACRs current MercuryExecutionTimeout.
                // Unlike the single-door command, the strike, held-open and access-granted values
                // are not read from any reader; fixed zeros are sent for the whole group.
                short strikeMaxTime = 0;
                short heldOpenAlarmTime = 0;
                short enableAccessGranted = 0;
                bool status = this.Asi.DoorGroupMomentaryUnlockCommand(hshDoors, execTime, strikeMaxTime, heldOpenAlarmTime, enableAccessGranted, ResultHandler);
            }
        }
    }
}
