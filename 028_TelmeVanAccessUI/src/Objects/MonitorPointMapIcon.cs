/*
 * Shows a monitor point on a map and keeps its picture in step with the point's status.
 * RequestStatus stores the interface, attaches the status handler, subscribes with the filter from
 * GetFilterSpec, then asks the controller for the point's status. Replies come back through
 * EventClient_HardwareStatusEventReceived, which checks them with ValidReportType and copies the
 * status icon of the matching entry into StateIcon. ShowActionDialog opens the point's actions
 * dialog by its node id.
 */
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// Map icon for a monitor point: it follows the point's status reports.
    /// </summary>
    internal class MonitorPointMapIcon : MapIcon
    {
        public MonitorPointMapIcon(int databaseId, object parent) : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.MonitorPoint;
        }

        public MonitorPointMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId,
                                 short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition,
                                 int height, int width, int labelPosition, object parent)
            : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId,
                   xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.MonitorPoint;
        }

        public override AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            // The filter matches only monitor point status replies from the icon's controller
            // (MapIconScpId) for the icon's point index, cast to short as in the request below.
            var filterSpec = new AccessHardwareStatusFilterSpec();
            filterSpec.AddReplyType(MercurySCPReplyType.MercSCPReplySrMp);
            filterSpec.AddPanelID(MapIconScpId);
            filterSpec.AddSourceID((short)MapIconMercuryIndex);
            return filterSpec;
        }

        /// <summary>
        /// Subscribes to the point's status replies before asking for its status, so the reply
        /// is not missed.
        /// </summary>
        public override void RequestStatus(IAsi asi)
        {
            _asi = asi;
            // Removing the handler before adding it keeps repeated RequestStatus calls from
            // attaching it twice, so each report is handled once.
            _asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;
            _asi.EventClient.HardwareStatusEventReceived += EventClient_HardwareStatusEventReceived;
            _asi.EventClient.SubscribeToHardwareStatusEvents(GetFilterSpec());
            // Uses the same controller and index as the filter, so the reply to this request
            // passes it.
            _asi.StatusRequestMonitorPoint(MapIconScpId, (short)MapIconMercuryIndex, 1);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return replyType == MercurySCPReplyType.MercSCPReplySrMp;
        }

        /// <summary>The icon takes the status icon of the report entry of its point.</summary>
        protected override void EventClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args,
                                                                         AccessHardwareStatusEvent statusEvent)
        {
            // Replies of any other type, or whose data is not an SCPReplyAssetSrBase, are ignored.
            if (ValidReportType(statusEvent.ReplyType) && statusEvent.Reply.ReplyData is SCPReplyAssetSrBase report)
            {
                // A report can list several points, so only entries for this icon's index count;
                // if several match, the last one wins, and if none match, StateIcon keeps its
                // value.
                foreach (var item in report.StatusReturnList.Where(i => i.MercuryIndex == MapIconMercuryIndex))
                {
                    StateIcon = item.StatusIcon;
                }
            }
        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            new MonitorPoint(MapIconNodeId).ActionsDialog(imgList, methods);
        }
    }
}
