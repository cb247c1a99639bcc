/*
 * Shows an elevator floor on a map as a control point of its controller. The icon subscribes to
 * that controller's status replies of one type and requests the point's status. It then takes its
 * state icon from the matching entry of each report. MapIconScpId and MapIconMercuryIndex select
 * the point, both in the filter and in the request. The action dialog is built from ElevatorFloor
 * for the icon's node.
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
    /// Map icon for an elevator floor: the floor is a relay (control point) of its elevator, whose status reports it follows.
    /// </summary>
    internal class ElevatorFloorMapIcon : MapIcon
    {
        public ElevatorFloorMapIcon(int databaseId, object parent) : base(databaseId, parent)
        {
            // Both constructors set this type, so the icon is an ElevatorFloor whichever
            // constructor is used.
            _type = MapIconTypeEnum.ElevatorFloor;
        }

        public ElevatorFloorMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId,
                                 short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition,
                                 int height, int width, int labelPosition, object parent)
            : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId,
                   xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.ElevatorFloor;
        }

        public override AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            // The filter narrows events to one reply type, to this icon's controller as panel, and
            // to its point index as source.
            var filterSpec = new AccessHardwareStatusFilterSpec();
            filterSpec.AddReplyType(MercurySCPReplyType.MercSCPReplySrCp);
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
            // Detaching before attaching leaves one handler after repeated calls rather than one
            // per call; removing a handler that is not attached does nothing.
            _asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;
            _asi.EventClient.HardwareStatusEventReceived += EventClient_HardwareStatusEventReceived;
            _asi.EventClient.SubscribeToHardwareStatusEvents(GetFilterSpec());
            _asi.StatusRequestControlPoint(MapIconScpId, (short)MapIconMercuryIndex, 1);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // Only this reply type is accepted, the same one the filter subscribes to.
            return replyType == MercurySCPReplyType.MercSCPReplySrCp;
        }

        /// <summary>The icon takes the status icon of the report entry of its point.</summary>
        protected override void EventClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args,
                                                                         AccessHardwareStatusEvent statusEvent)
        {
            // Replies whose data is not a status report are ignored.
            if (ValidReportType(statusEvent.ReplyType) && statusEvent.Reply.ReplyData is SCPReplyAssetSrBase report)
            {
                // Only the entries for this icon's point apply. If several match, the last one
                // sets the icon; if none match, StateIcon keeps its value.
                foreach (var item in report.StatusReturnList.Where(i => i.MercuryIndex == MapIconMercuryIndex))
                {
                    StateIcon = item.StatusIcon;
                }
            }
        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            // A new ElevatorFloor is built from the node id on each call, so the dialog does not
            // depend on the icon's current state.
            new ElevatorFloor(MapIconNodeId).ActionsDialog(imgList, methods);
        }
    }
}
