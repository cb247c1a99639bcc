namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandDoorGroupUnlock : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                // The destination doors happen to be the same as the source doors for this command.
                System.Collections.Generic.Dictionary<short, System.Collections.Generic.List<short>> hshDoors =
                    CustomCommandHelper.GetControllerDoorsToAffect(this.PointBO as TelmeVan.AccessUI.Objects.Global.DoorGroup);
                // Action code 2 is logged here; lock logs 3 and momentary unlock logs 1.
                TelmeVan.Access.Common.AccessBO.SendUserActionTransaction(
                    hshDoors,
                    2,
                    TelmeVan.Access.Common.MercurySCPTransSrcType.DOOR, null, "", null, -1);

                // Mode 0x2 is "Unlock"
                bool status = this.Asi.DoorGroupModeSetCommand(CustomCommandHelper.GetControllerDoorsToAffect(this.PointBO as TelmeVan.AccessUI.Objects.Global.DoorGroup), 0x2, ResultHandler);
            }
        }
    }
}
