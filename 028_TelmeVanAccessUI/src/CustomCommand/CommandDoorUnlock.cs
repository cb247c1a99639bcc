namespace TelmeVan.AccessUI.CustomCommand
{
    /// <summary>Command: sets the door's reader to mode 0x2, "Unlock".</summary>
    public class CommandDoorUnlock : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                ACR acr = this.PointBO as ACR;
                if (acr == null)
                {
                    return;
                }
                // Action code 2 is unlock, as for a door group.
                TelmeVan.Access.Common.AccessBO.SendUserActionTransaction(
                    acr.ScpId,
                    acr.MercuryIndex,
                    2,
                    TelmeVan.Access.Common.MercurySCPTransSrcType.DOOR, null, "", null, -1);
                bool status = this.Asi.AcrModeSetCommand(System.Convert.ToInt16(acr.ScpId), System.Convert.ToInt16(acr.MercuryIndex), 0x2, ResultHandler);
            }
        }
    }
}
