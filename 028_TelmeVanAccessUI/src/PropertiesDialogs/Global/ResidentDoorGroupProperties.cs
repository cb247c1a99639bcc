using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common.Security;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    /// <summary>
    /// The properties dialog of a resident door group: the global group dialog over resident
    /// doors, whose own dialog opens on a double-click.
    /// </summary>
    public class ResidentDoorGroupProperties : GlobalGroupProperties
    {
        public ResidentDoorGroupProperties(ResidentDoorGroup residentDoorGroup, bool isEditMode) : base(residentDoorGroup)
        {
            IsEditMode = isEditMode;
        }

        protected override void OpenGlobalItemPropertiesDialog(LinkNode sitesLinkNode, short siteId, short channelId, short controllerId, short pointId, int rowIndex)
        {
            var door = new ResidentDoor(pointId);
            if (door.UserHasComponentPermission(AccessPermissionType.View) && door.PropertiesDialog(_MasterImageList, false) == DialogResult.OK)
            {
                GetControls();
                PopulateGroupControls();
            }
        }
    }
}
