/*
 * Fits the status updater to monitor points. It listens only for monitor point status replies and
 * finds each group member's controller and Mercury index through the MonitorPoints table. It
 * requests the statuses one point at a time. The constructor replaces the base lists before any
 * subscription, so the filter spec and the FilterSpecData entries carry the monitor point reply
 * type. For offline controllers, reports come from the cache manager's monitor point cache.
 */
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Handles Status Requests for the monitor points of monitor point global groups (and of
    /// alarm point groups, which are such groups).
    /// </summary>
    public class MonitorPointGlobalUpgrader : GlobalStatusTransactionUpdater
    {
        /// <summary>
        /// Constructor which initializes the overridden private fields.
        /// </summary>
        /// <param name="asi">Communication Interface</param>
        /// <param name="groupsToSubscribe">List of statusable groups</param>
        public MonitorPointGlobalUpgrader(IAsi asi, List<StatusableGlobalGroup> groupsToSubscribe)
            : base(asi, groupsToSubscribe)
        {
            // The base constructor left these lists empty. They must be set here because
            // SubscribeForUpdatesIfControllerOnline and GetFilterSpecData read them.
            _statusReplyTypes = new List<MercurySCPReplyType>() { MercurySCPReplyType.MercSCPReplySrMp };
            _reportTypes = new List<Access.Common.ReplyClasses.StatusReportType>() { Access.Common.ReplyClasses.StatusReportType.MonitorPoint };
        }

        /// <summary>
        /// Issues a Refresh status request for the monitor points of the controller.
        /// </summary>
        public override void IssueStatusRequestForController(short controllerId)
        {
            FilterSpecData data;
            // Queries the database on every call. A controller that holds none of the groups'
            // points gets no request.
            if (GetFilterSpecData(_groups).TryGetValue(controllerId, out data))
            {
                IssueInitialStatusRequest(controllerId, data);
            }
        }

        /// <summary>
        /// Reads, per controller, the monitor points of the groups with their Mercury indexes.
        /// </summary>
        protected override Dictionary<short, FilterSpecData> GetFilterSpecData(List<StatusableGlobalGroup> groups)
        {
            var map = new Dictionary<short, FilterSpecData>();
            var points = groups.Where(g => g.Points != null).SelectMany(g => g.Points).Distinct().ToList();
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Members without a controller or a Mercury index are skipped.
                foreach (var point in context.MonitorPoints.Where(m => points.Contains(m.MonitorPoint_ID)).ToList())
                {
                    if (point.SCP_ID == null || point.Mercury_MonitorPoint_Index == null)
                        continue;
                    FilterSpecData data;
                    // Builds one entry per controller. Points on controller 2 with indexes 5, 9
                    // and 7 give a single entry with First 5 and Last 9.
                    if (!map.TryGetValue(point.SCP_ID.Value, out data))
                    {
                        data = new FilterSpecData { DatabasePoints = new List<short>(), MercuryIndices = new List<short>(), ReplyTypes = _statusReplyTypes };
                        map.Add(point.SCP_ID.Value, data);
                    }
                    data.DatabasePoints.Add(point.MonitorPoint_ID);
                    data.MercuryIndices.Add(point.Mercury_MonitorPoint_Index.Value);
                }
            }
            foreach (var data in map.Values)
            {
                // Min and Max cannot meet an empty list, because an entry is only created when an
                // index is added to it.
                data.FirstMercuryIndex = data.MercuryIndices.Min();
                data.LastMercuryIndex = data.MercuryIndices.Max();
            }
            return map;
        }

        protected override void IssueInitialStatusRequest(short controllerId, FilterSpecData data)
        {
            // Sends one request per point with a count of 1, not one range request. Indexes 5, 7
            // and 9 make three requests, and none are sent for 6 or 8.
            foreach (short mercuryId in data.MercuryIndices)
            {
                // The callback is the base class's handler, which does nothing with the result.
                _asi.StatusRequestMonitorPoint(controllerId, mercuryId, 1, _statusRequestHandler);
            }
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return replyType == MercurySCPReplyType.MercSCPReplySrMp;
        }

        protected override void IssueHardwareStatusRequest(short firstIndex, short lastIndex, short namespaceId,
            short scpId, string computerName)
        {
            // The count covers the whole range, so first 5 and last 9 request 5 points.
            _asi.StatusRequestMonitorPoint(scpId, firstIndex, (short)(lastIndex - firstIndex + 1), computerName);
        }

        protected override List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(short controllerId)
        {
            return _statusCacheManager.UpdateMonitorPointCacheForOfflineController(controllerId);
        }
    }
}
