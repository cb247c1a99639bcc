/*
 * Locks one door by returning its reader to the reader's configured default mode, after logging a
 * user action transaction.
 */
namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandDoorLock : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                ACR acr = this.PointBO as ACR;
                // A point that is not an ACR ends the command silently, even though the permission
                // check has already passed.
                if (acr == null)
                {
                    return;
                }

                TelmeVan.Access.Common.AccessBO.SendUserActionTransaction(
                    acr.ScpId,
                    acr.MercuryIndex,
                    3,
                    TelmeVan.Access.Common.MercurySCPTransSrcType.DOOR, null, "", null, -1);

                bool status = this.Asi.AcrModeSetCommand(System.Convert.ToInt16(acr.ScpId), System.Convert.ToInt16(acr.MercuryIndex), System.Convert.ToInt16(acr.DefaultModeId), ResultHandler);
            }
        }
    }
}
