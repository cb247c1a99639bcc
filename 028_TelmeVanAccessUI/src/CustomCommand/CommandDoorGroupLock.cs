/*
 * Locks every door in a door group. After the permission check it logs a user action transaction
 * for the group's doors. It then sends mode-set commands built from the group's per-controller
 * door lists with their default modes, and results come back through the shared ResultHandler.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandDoorGroupLock : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                System.Collections.Generic.Dictionary<short, System.Collections.Generic.List<short>> hshDoors =
                    CustomCommandHelper.GetControllerDoorsToAffect(this.PointBO as TelmeVan.AccessUI.Objects.Global.DoorGroup);
                TelmeVan.Access.Common.AccessBO.SendUserActionTransaction(
                    hshDoors,
                    3,
                    TelmeVan.Access.Common.MercurySCPTransSrcType.DOOR, null, "", null, -1);

                // Grab a list of all doors configured in all the controllers being updated.
                System.Collections.Generic.Dictionary<short, System.Collections.Generic.Dictionary<short, System.Collections.Generic.List<short>>> controllerDoors
                    = CustomCommandHelper.GetControllerDoorsToAffectWithDefaultMode(this.PointBO as TelmeVan.AccessUI.Objects.Global.DoorGroup);

                // One mode-set command is sent per outer key, passing that key as the second
                // argument with its inner dictionary; an empty group sends none.
                foreach (short iScpId in controllerDoors.Keys)
                {
                    this.Asi.DoorGroupModeSetCommand(controllerDoors[iScpId], iScpId, ResultHandler);
                }
            }
        }
    }
}
