/*
 * A map icon with no status and no actions. Its constructors only pass through to the base class
 * and set no icon type of their own. Status requests do nothing, and its filter spec is empty.
 * Every reply type is rejected as a report, and no actions dialog opens.
 */
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Objects.MapIcons
{
    public class EngageMapIcon : MapIcon
    {
        public EngageMapIcon(int databaseId, object parent) : base(databaseId, parent)
        {
        }

        public EngageMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent) : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent)
        {
        }

        /// <summary>
        /// ENGAGE sites, access levels, holidays and time periods report no hardware status.
        /// </summary>
        public override AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            // A new, empty spec is returned on each call.
            return new AccessHardwareStatusFilterSpec();
        }

        /// <summary>
        /// Empty, so no status request reaches the hardware interface.
        /// </summary>
        public override void RequestStatus(IAsi asi)
        {
        }

        /// <summary>
        /// These items have no actions to show.
        /// </summary>
        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // False for every reply type, so no reply is taken as a status report for these icons.
            return false;
        }
    }
}
