/*
 * Requests a momentary unlock of the selected reader through the action API. It uses the API user
 * name and password from the application settings, not the logged-in user's credentials. Nothing
 * is sent without permission or when the point is not an ACR.
 */
using System;
using TelmeVan.AccessUI.ActionApiClient;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand
{
    /// <summary>
    /// Executes a momentary door unlock request using the ActionAPI
    /// </summary>
    public class CommandEngageDoorMomentaryUnlock : CustomCommandBase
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

                var username = AppContext.One.Settings.ApiUsername;
                var password = AppContext.One.Settings.ApiPassword;
                using (var client = CommandEngageHelper.GetActionApiClient())
                {
                    // StrikeMinimumTime is narrowed to short, so it must fit in Int16.
                    client.ExecuteAction_MomentaryUnlock(username, password, acr.NameSpaceID, acr.Node_ID, -1, (short)acr.StrikeMinimumTime, 0, 0, Environment.MachineName);
                }
            }
        }
    }
}
