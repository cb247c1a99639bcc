using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// Map icon for a plug-in device; it opens the device's actions dialog.
    /// </summary>
    internal class PluginMapIcon : MapIcon
    {
        public PluginMapIcon(int databaseId, object parent) : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.PluginLinkIcon;
        }

        public PluginMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId,
                                 short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition,
                                 int height, int width, int labelPosition, object parent)
            : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId,
                   xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.PluginLinkIcon;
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
            new Plugin(MapIconNodeId, MapIconNamespaceId).ActionsDialog(imgList, methods);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return false;
        }
    }
}
