using System.Collections.Generic;
using System.Linq;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Handles Status Requests for Elevator and Floors.
    /// </summary>
    public class ElevatorFloorGroupUpgrader : GlobalStatusTransactionUpdater
    {
        private const short ElevatorFloorNamespaceId = 9;

        /// <summary>
        /// Constructor which initializes the overridden private fields.
        /// </summary>
        /// <param name="asi">Communication Interface</param>
        /// <param name="groupsToSubscribe">List of statusable groups</param>
        public ElevatorFloorGroupUpgrader(IAsi asi, List<StatusableGlobalGroup> groupsToSubscribe)
            : base(asi, groupsToSubscribe)
        {
            // Only timezone status replies and floor group reports are handled, to match
            // ValidReportType.
            _statusReplyTypes = new List<MercurySCPReplyType>() { MercurySCPReplyType.StatusTz };
            _reportTypes = new List<StatusReportType>() { StatusReportType.AsiFloorGroupReport };
        }

        /// <summary>
        ///  Refresh status requests are not issued for elevator floor groups.
        /// </summary>
        /// <param name="controllerId">Specific controller to request status for.</param>
        public override void IssueStatusRequestForController(short controllerId)
        {
            //no support for non-offline updating
        }

        /// <summary>
        /// Gets all the controllers from the list of statusable groups.
        /// </summary>
        /// <param name="groupIds">Group to request controllers for</param>
        /// <returns>List of all Controllers in the system.</returns>
        protected override List<short> GetControllers(List<StatusableGlobalGroup> groupIds)
        {
            // An empty list means no controllers are gathered from the groups, so nothing is
            // requested for a controller here.
            var controllerIds = new List<short>();
            return controllerIds;
        }

        protected override List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(short controllerId)
        {
            // Offline controllers give no cached reports for floor groups.
            return null; //no support for non-offline updating
        }

        protected override void IssueInitialStatusRequest(short controllerId, FilterSpecData data)
        {
            //no support for non-offline updating
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return replyType == MercurySCPReplyType.StatusTz;
        }

        /// <summary>
        /// Requests the timezone status report for an elevator floor group.
        /// </summary>
        /// <param name="firstIndex">The first index.</param>
        /// <param name="lastIndex">The last index.</param>
        /// <param name="namespaceId">The namespace id.</param>
        /// <param name="scpId">The SCP id.</param>
        /// <param name="computerName"></param>
        protected override void IssueHardwareStatusRequest(short firstIndex, short lastIndex, short namespaceId, short scpId, string computerName)
        {
            // Requests for other namespaces are ignored. Only the single timezone at firstIndex is
            // asked for, and lastIndex is not used.
            if (namespaceId == ElevatorFloorNamespaceId)
            {
                _asi.StatusRequestTimezone(scpId, firstIndex, 1);
            }
        }
    }


}
