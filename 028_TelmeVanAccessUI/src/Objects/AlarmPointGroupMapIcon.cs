using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// Map icon for an alarm point group. It watches monitor status reports for its own panel and
    /// index.
    /// </summary>
    internal class AlarmPointGroupMapIcon : MapIcon
    {
        #region Construction

        public AlarmPointGroupMapIcon(int databaseId, object parent)
            : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.AlarmPointGroup;
        }

        public AlarmPointGroupMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent)
            : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.AlarmPointGroup;
        }

        #endregion Construction

        #region MapIcon Overrides

        /// <summary>
        /// Construct a filter spec for the hardware status filter.
        /// </summary>
        /// <returns>
        /// A filter spec for the hardware status filter.
        /// </returns>
        public override AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            AccessHardwareStatusFilterSpec retVal = new AccessHardwareStatusFilterSpec();

            // The filter narrows to this panel and this source index, so the icon gets only its
            // own monitor reports and not every group on the controller.
            retVal.AddReplyType(MercurySCPReplyType.MonitorStatusReport);
            retVal.AddPanelID(MapIconScpId);
            // The index is cast to short because the filter takes short ids. An index above
            // short.MaxValue would wrap to a negative id.
            retVal.AddSourceID((short)MapIconMercuryIndex);

            return retVal;
        }

        /// <summary>
        /// Request that this MapIcon fill in its status.
        /// </summary>
        /// <param name="asi">The ASI instance to use to get the status</param>
        public override void RequestStatus(IAsi asi)
        {
            // Sync up the ASI - we'll probably need this for subsequent requests.
            _asi = asi;

            // Set up the event reception.
            _asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;
            // Removing before adding keeps the handler attached once, so calling RequestStatus
            // again does not handle each event twice.
            _asi.EventClient.HardwareStatusEventReceived += EventClient_HardwareStatusEventReceived;
            // The subscription is made before the status request so the reply to that request is
            // not missed.
            _asi.EventClient.SubscribeToHardwareStatusEvents(GetFilterSpec());

            // Request.
            _asi.StatusRequestMonitorPointGroup(MapIconScpId, (short)MapIconMercuryIndex, 1);
        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            // The dialog object is built from the node id, not from the database id.
            TelmeVan.AccessUI.Objects.Global.AlarmPointGroup alarmPointGroup = new TelmeVan.AccessUI.Objects.Global.AlarmPointGroup(MapIconNodeId, null);
            alarmPointGroup.ActionsDialog(imgList, methods);
        }

        #endregion
        #region Overrides

        /// <summary>
        /// Indicates whether the reply type associated with hardware change
        /// session argument is valid for the current MapIcon type. 
        /// </summary>
        /// <param name="replyType">
        /// The hardware status reply type.
        /// </param>
        /// <returns>
        /// True if the reply type applies to the current MapIcon type. Otherwise, false.
        /// </returns>
        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return replyType == MercurySCPReplyType.MonitorStatusReport;
        }

        #endregion
    }
}
