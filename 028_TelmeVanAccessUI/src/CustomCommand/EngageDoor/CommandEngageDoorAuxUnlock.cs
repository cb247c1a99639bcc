using System;
using TelmeVan.AccessUI.ActionApiClient;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand.EngageDoor
{
    /// <summary>
    /// Executes a long tirm door unlock request using the ActionAPI for the Engage Reader AuxOut connected Strike
    /// </summary>
    public class CommandEngageDoorAuxUnlock : CustomCommandBase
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

                var identity = (IDIdentity)System.Threading.Thread.CurrentPrincipal.Identity;
                var sysUser = SysUser.Read(identity.Name);
                var password = sysUser.Password;
                using (var client = CommandEngageHelper.GetActionApiClient())
                {
                    client.ExecuteAction_AuxUnlock(identity.Name, password, acr.Node_ID, Environment.MachineName);
                }
            }
        }
    }
}
