using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Objects.Global;
using System.Windows.Forms;
using TelmeVan.Premisys;




namespace TelmeVan.AccessUI.Objects.MapIcons
{
    /// <summary>
    /// A map icon for a monitor point global group. Unlike the other group icons, it loads no point
    /// list at construction; it only sets its icon type. It requests no status and returns an empty
    /// filter spec. It accepts only Monitor replies as reports. Acting on it builds a
    /// MonitorPointGlobal for the icon's node and shows that object's actions dialog.
    /// </summary>
    internal class MonitorPointGlobalGroupMapIcon : MapIcon
    {
        public MonitorPointGlobalGroupMapIcon(int databaseId, object parent) : base(databaseId, parent)
        {
            // Sets the type only; no point ids are read from GlobalGroupPoints here.
            _type = MapIconTypeEnum.MonitorPointGroup;
        }


        public MonitorPointGlobalGroupMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent) : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.MonitorPointGroup;
        }

        public override AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            AccessHardwareStatusFilterSpec filters = new AccessHardwareStatusFilterSpec();
            return filters;
        }

        /// <summary>
        /// Empty, so nothing is sent through the given interface.
        /// </summary>
        public override void RequestStatus(IAsi _Asi)
        {
           
        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            // The MonitorPointGlobal gets a null parent and is used only to open its actions
            // dialog.
            MonitorPointGlobal monitorForm = new MonitorPointGlobal(MapIconNodeId, null);
            monitorForm.ActionsDialog(imgList, methods);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // Only Monitor replies count as status reports for this icon.
            return replyType == MercurySCPReplyType.Monitor;
        }
    }
}
