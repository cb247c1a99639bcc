using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI.Objects.MapIcons
{
    /// <summary>
    /// Map icon for an elevator floor group; it opens the group's actions dialog.
    /// </summary>
    public class ElevatorFloorGroupMapIcon : MapIcon
    {
        public ElevatorFloorGroupMapIcon(int databaseId, object parent) : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.ElevatorFloorGroup;
        }

        public ElevatorFloorGroupMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId,
                                 short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition,
                                 int height, int width, int labelPosition, object parent)
            : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId,
                   xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.ElevatorFloorGroup;
        }

        /// <summary>
        /// Returns an empty spec: the icon follows no hardware status of its own.
        /// </summary>
        public override AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            return new AccessHardwareStatusFilterSpec();
        }

        /// <summary>
        /// No status is requested for this icon.
        /// </summary>
        public override void RequestStatus(IAsi asi)
        {
        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            new Global.ElevatorFloorGroup(MapIconNodeId).ActionsDialog(imgList, methods);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return false;
        }
    }
}
