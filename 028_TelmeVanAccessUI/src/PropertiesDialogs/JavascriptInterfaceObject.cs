/*
 * Exposes methods that the dashboard page's scripts can call through the browser's
 * ObjectForScripting. They return the user name and password hash, open the actions dialog for a
 * door or cabinet looked up by name, and open a cardholder's data entry screen.
 */
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.PropertiesDialogs
{
    [ComVisible(true)]
    public class JavascriptInterfaceObject
    {
        private readonly IMainFormAccessMethods _accessMethods;
        private readonly ImageList _imageList;
        /// <summary>
        /// Starts empty until DashBoard assigns it after creating this object.
        /// </summary>
        internal string _passwordHashForUser = string.Empty;

        public JavascriptInterfaceObject(IMainFormAccessMethods accessMethods, ImageList imageList)
        {
            _imageList = imageList;
            _accessMethods = accessMethods;
        }

        public bool Premisys()
        {
            return true;
        }

        public string GetCurrentUserName()
        {
            return AppContext.One.Settings.Username;
        }

        public string GetCurrentPasswordHash()
        {
            return _passwordHashForUser;
        }

        /// <summary>
        /// Finds the node with this name in the Door namespace. FirstOrDefault yields 0 when none
        /// matches, and that id is still passed to Door.
        /// </summary>
        public void LaunchDoorInterface(string doorName)
        {
            //find the door and launch the action

            int doorNodeId;


            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                doorNodeId = dc.Nodes.Where(a => a.Name == doorName
                                                 && a.NameSpace_ID == NameSpaceIdEnum.Door).Select(a => a.Node_ID).FirstOrDefault();
            }

            var doorInfo = new Door(doorNodeId);

            var result = doorInfo.ActionsDialog(_imageList, _accessMethods);
        }

        /// <summary>
        /// Same lookup as LaunchDoorInterface but in the Cabinet namespace, again giving 0 when no
        /// node matches.
        /// </summary>
        public void LaunchCabinetInterface(string doorName)
        {
            //find the door and launch the action

            int cabNodeId;


            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                cabNodeId = dc.Nodes.Where(a => a.Name == doorName
                                                 && a.NameSpace_ID == NameSpaceIdEnum.Cabinet).Select(a => a.Node_ID).FirstOrDefault();
            }

            var cabInfo = new Objects.Cabinet(cabNodeId);

            var result = cabInfo.ActionsDialog(_imageList, _accessMethods);
        }

        public void LaunchDataEntryScreen(long cardHolderId)
        {
            // The current principal's identity must be an IDIdentity, or this cast throws.
            var dataEntryScreenId = BusinessObject.ScreenHelper.GetDefaultScreenDesignForUser((IDIdentity)System.Threading.Thread.CurrentPrincipal.Identity);
            _accessMethods.OpenCardholderInRunner(dataEntryScreenId, cardHolderId, false);
        }
    }
}
