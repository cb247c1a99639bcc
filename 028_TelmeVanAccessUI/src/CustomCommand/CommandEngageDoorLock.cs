/*
 * Sends a lock door-mode action for the selected reader through the action API. It authenticates
 * as the logged-in user, using the password stored on that user's SysUser record. Nothing is sent
 * without permission or when the selected point is not an ACR.
 */
using System;
using TelmeVan.AccessUI.ActionApiClient;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand
{
    /// <summary>
    /// Sets a door lock using the ActionAPI
    /// </summary>
    public class CommandEngageDoorLock : CustomCommandBase
    {
        /// <summary>
        /// Command Execute.
        /// </summary>
        public override void Execute()
        {
            if (CheckPermission())
            {
                var acr = PointBO as ACR;
                if (acr == null) return;

                // The identity must be an IDIdentity; its Name is used both to look up the SysUser
                // and as the API user name.
                var identity = (IDIdentity)System.Threading.Thread.CurrentPrincipal.Identity;
                var sysUser = SysUser.Read(identity.Name);
                var password = sysUser.Password;
                using (var client = CommandEngageHelper.GetActionApiClient())
                {
                    client.ExecuteAction_DoorElevatorMode(identity.Name, password, acr.NameSpaceID, acr.Node_ID, DoorOverrideMode.Lock, Environment.MachineName);
                }
            }
        }
    }
}
