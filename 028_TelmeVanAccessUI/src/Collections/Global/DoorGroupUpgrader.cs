/*
 * Handles door (ACR) status for global groups by filling in the hooks of
 * GlobalStatusTransactionUpdater. The constructor sets the ACR reply and report types.
 * IssueInitialStatusRequest stores each controller's FilterSpecData and then requests every ACR
 * index one at a time. IssueStatusRequestForController repeats that request only for controllers
 * it has stored.
 */
using System;
using System.Collections.Generic;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Handles Status Requests for Doors.
    /// </summary>
    public class DoorGroupUpgrader : GlobalStatusTransactionUpdater
    {
        /// <summary>
        /// Compared with namespaceId in IssueHardwareStatusRequest.
        /// </summary>
        private const short AcrNamespaceId = 70;

        /// <summary>
        /// Filled only by IssueInitialStatusRequest, so a refresh for a controller not yet seen
        /// does nothing.
        /// </summary>
        private Dictionary<int, FilterSpecData> _mapControllerIdToFilterSpecData = new Dictionary<int, FilterSpecData>();

        /// <summary>
        /// Constructor which initializes the overridden private fields.
        /// </summary>
        /// <param name="asi">Communication Interface</param>
        /// <param name="groupsToSubscribe">List of statusable groups</param>
        public DoorGroupUpgrader(IAsi asi, List<StatusableGlobalGroup> groupsToSubscribe)
            : base(asi, groupsToSubscribe)
        {
            _statusReplyTypes = new List<MercurySCPReplyType>() { MercurySCPReplyType.StatusAcr };
            _reportTypes = new List<StatusReportType>() { StatusReportType.AcrGroupReport };
        }

        /// <summary>
        ///  Issues a Refresh status request for the Door Lock strikes.
        /// </summary>
        /// <param name="controllerId">Specific controller to request status for.</param>
        public override void IssueStatusRequestForController(short controllerId)
        {
            if (_mapControllerIdToFilterSpecData.ContainsKey(controllerId))
            {
                IssueInitialStatusRequest(controllerId, _mapControllerIdToFilterSpecData[controllerId]);
            }
        }

        protected override void IssueInitialStatusRequest(short controllerId, FilterSpecData data)
        {
            // A later initial request replaces the data stored earlier for the same controller.
            _mapControllerIdToFilterSpecData[controllerId] = data;
            foreach (short mercuryId in data.MercuryIndices)
            {
                // Sends one request per index, each with a count of 1.
                _asi.StatusRequestAcr(controllerId, mercuryId, 1, _statusRequestHandler);
            }
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return replyType == MercurySCPReplyType.StatusAcr;
        }

        protected override void IssueHardwareStatusRequest(short firstIndex, short lastIndex, short namespaceId,
            short scpId, string computerName)
        {
            if (namespaceId == AcrNamespaceId)
            {
                // Requests the single ACR at firstIndex; calls for other namespaces are ignored.
                _asi.StatusRequestAcr(Convert.ToInt16(scpId), Convert.ToInt16(firstIndex), 1, computerName);
            }
        }

        protected override List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(short controllerId)
        {
            return _statusCacheManager.UpdateDoorCacheForOfflineController(controllerId);
        }
    }
}
