using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;

using System;
using System.Linq;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// Map icon for a controller panel. Its picture comes from id reports that name this panel's
    /// id.
    /// </summary>
    internal class SCPMapIcon : MapIcon
    {
        #region Construction

        public SCPMapIcon(int databaseId, object parent)
            : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.Scp;
        }

        public SCPMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent)
            : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.Scp;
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

            // All three reply types pass the filter, but the handler acts only on SCPIDReported.
            // The other two are let through and then ignored.
            retVal.AddReplyType(MercurySCPReplyType.MasterSCPIDReport);
            retVal.AddReplyType(MercurySCPReplyType.SCPIDReported);
            retVal.AddReplyType(MercurySCPReplyType.SCPStatusReport);
            retVal.AddPanelID(MapIconScpId);

            return retVal;
        }

        /// <summary>
        /// Request that this MapIcon fill in its status.
        /// </summary>
        /// <param name="asi">The ASI instance to use to get the status</param>
        public override void RequestStatus(IAsi asi)
        {
            // This reads the database on every call. A panel that is not polling, or has no row,
            // shows picture 527 until an id report replaces it.
            if (!IsPolling())
            {
                StateIcon = 527;
            }

            // Sync up the ASI - we'll probably need this for subsequent requests.
            _asi = asi;

            // Set up the event reception.
            _asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;
            // Removing first keeps a single handler attached across repeated RequestStatus calls.
            _asi.EventClient.HardwareStatusEventReceived += EventClient_HardwareStatusEventReceived;
            // The subscription must be in place before StatusRequestScpId is sent, or the reply
            // could arrive with no filter to receive it.
            _asi.EventClient.SubscribeToHardwareStatusEvents(GetFilterSpec());

            // Request.
            _asi.StatusRequestScpId(MapIconScpId);
        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            SCP scpDialog = new SCP(MapIconNodeId);
            scpDialog.ActionsDialog(imgList, methods);
        }

        #endregion MapIcon Overrides

        #region hardware status event driven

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
            return replyType == MercurySCPReplyType.SCPIDReported || replyType == MercurySCPReplyType.MasterSCPIDReport || replyType == MercurySCPReplyType.SCPStatusReport;
        }

        /// <summary>
        /// Handler that receives Hardware Status change session events.
        /// </summary>
        /// <param name="sender">See .NET Framework Documentation.</param>
        /// <param name="args">See .NET Framework Documentation.</param>
        protected override void EventClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
        {
            // The filter already limits the panel, so the SCP_ID check below is what stops another
            // panel's report from changing this icon.
            if (ValidReportType(statusEvent.ReplyType))
            {
                // only displaying icon color for retreived hardware status,
                // no requests based on event driven status change

                if (statusEvent.ReplyType == MercurySCPReplyType.SCPIDReported)
                {
                    // This is a direct cast, so ReplyData of any other type throws here instead of
                    // coming out as null.
                    Access.Common.ReplyClasses.SCPReplyIDReport idReport = (Access.Common.ReplyClasses.SCPReplyIDReport)statusEvent.Reply.ReplyData;
                    if (idReport != null && idReport.SCP_ID == MapIconScpId)
                    {
                        // StatusObject is read without a null check, so a report with no status
                        // object throws here.
                        StateIcon = idReport.StatusObject.StatusIcon;
                    }
                }
            }
        }

        /// <summary>
        /// Determines if this SCP is configured to poll the other SCPs. 
        /// </summary>
        /// <returns>true if this SCP is configured to poll the other SCPs</returns>
        private bool IsPolling()
        {
            bool retVal = false;

            using (var db = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var scp = (from mscp in db.SCPs where mscp.SCP_ID == MapIconScpId select mscp).FirstOrDefault();
                retVal = scp != null && scp.IsPolling;
            }

            return retVal;
        }

        #endregion hardware status event driven
    }
}
