using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;

using System.Windows.Forms;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// Map icon for an I/O board, picked out by its panel, its index and its map point name.
    /// </summary>
    internal class SIOMapIcon : MapIcon
    {
        #region Construction

        public SIOMapIcon(int databaseId, object parent)
            : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.Sio;
        }

        public SIOMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent)
            : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.Sio;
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

            retVal.AddReplyType(MercurySCPReplyType.SIOStatusReport);
            retVal.AddPanelID(MapIconScpId);
            // Source id narrows the filter to this board on the panel. The short cast wraps any
            // index above short.MaxValue.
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
            // Detaching first makes re-subscribing safe when status is requested more than once.
            _asi.EventClient.HardwareStatusEventReceived += EventClient_HardwareStatusEventReceived;
            // The subscription happens before the request so the matching report can be received.
            _asi.EventClient.SubscribeToHardwareStatusEvents(GetFilterSpec());

            // Request.
            _asi.StatusRequestSio(MapIconScpId, (short)MapIconMercuryIndex, 1);
        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            SIO sioDialog = new SIO(MapIconNodeId);
            // The dialog result is stored but never read, so the icon's state does not depend on
            // how the dialog closes.
            DialogResult dr = sioDialog.ActionsDialog(imgList, methods);
        }
        #endregion MapIcon Overrides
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
            return replyType == MercurySCPReplyType.SIOStatusReport;
        }

        /// <summary>
        /// Handler that receives Hardware Status change session events.
        /// </summary>
        /// <param name="sender">See .NET Framework Documentation.</param>
        /// <param name="args">See .NET Framework Documentation.</param>
        protected override void EventClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
        {
            if (ValidReportType(statusEvent.ReplyType))
            {
                // This is a direct cast, so the wrong reply data type throws an exception instead
                // of being skipped.
                Access.Common.ReplyClasses.SCPReplySIOStatusReport sioReport = (Access.Common.ReplyClasses.SCPReplySIOStatusReport)statusEvent.Reply.ReplyData;
                // A match needs both the same index and an exact, case-sensitive name. A
                // StatusObject or Name that is null throws instead of failing the match.
                if (sioReport != null &&
                    sioReport.StatusObject.MercuryIndex == MapIconMercuryIndex &&
                    sioReport.StatusObject.Name.Equals(MapPointName))
                {
                    StateIcon = sioReport.StatusObject.StatusIcon;
                }
            }
        }
        #endregion Overrides

    }
}
