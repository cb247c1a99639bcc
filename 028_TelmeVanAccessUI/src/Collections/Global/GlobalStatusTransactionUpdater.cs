using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Caching;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Raised when the rolled-up icon of a global group changes.
    /// </summary>
    public delegate void GlobalIconUpdatedEventHandler(short globalGroupId, bool pointsOffline, short statusIndex, string toolTip);

    /// <summary>
    /// Keeps the icons of a set of statusable global groups up to date: subscribes to the hardware
    /// status of their controllers, asks for the first statuses, caches the replies and rolls the
    /// member statuses up into each group's icon. Subclasses say which replies and requests belong
    /// to their group type.
    /// </summary>
    public abstract class GlobalStatusTransactionUpdater
    {
        protected IAsi _asi;
        protected List<StatusableGlobalGroup> _groups;
        protected List<MercurySCPReplyType> _statusReplyTypes = new List<MercurySCPReplyType>();
        protected List<StatusReportType> _reportTypes = new List<StatusReportType>();
        protected readonly StatusCacheManager _statusCacheManager = new StatusCacheManager();
        protected AsyncCallback _statusRequestHandler;
        private bool _subscribed;

        public event GlobalIconUpdatedEventHandler GlobalIconUpdated;

        protected GlobalStatusTransactionUpdater(IAsi asi, List<StatusableGlobalGroup> groupsToSubscribe)
        {
            _asi = asi;
            _groups = groupsToSubscribe;
            _statusRequestHandler = HandleStatusRequestResult;
        }

        /// <summary>
        /// Asks again for the statuses of the groups' points on one controller.
        /// </summary>
        public abstract void IssueStatusRequestForController(short controllerId);

        protected abstract void IssueInitialStatusRequest(short controllerId, FilterSpecData data);

        protected abstract bool ValidReportType(MercurySCPReplyType replyType);

        protected abstract void IssueHardwareStatusRequest(short firstIndex, short lastIndex, short namespaceId, short scpId, string computerName);

        protected abstract List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(short controllerId);

        /// <summary>
        /// The controllers that hold points of the groups, with their points' Mercury indexes.
        /// </summary>
        protected virtual List<short> GetControllers(List<StatusableGlobalGroup> groupIds)
        {
            return GetFilterSpecData(groupIds).Keys.ToList();
        }

        /// <summary>
        /// Reads, per controller, the doors of the groups with their Mercury indexes.
        /// </summary>
        protected virtual Dictionary<short, FilterSpecData> GetFilterSpecData(List<StatusableGlobalGroup> groups)
        {
            var map = new Dictionary<short, FilterSpecData>();
            var points = groups.Where(g => g.Points != null).SelectMany(g => g.Points).Distinct().ToList();
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                foreach (var acr in context.AccessControlReaders.Where(a => points.Contains(a.ACR_ID)))
                {
                    if (acr.SCP_ID == null || acr.Mercury_ACR_Index == null)
                        continue;
                    FilterSpecData data;
                    if (!map.TryGetValue(acr.SCP_ID.Value, out data))
                    {
                        data = new FilterSpecData { DatabasePoints = new List<short>(), MercuryIndices = new List<short>(), ReplyTypes = _statusReplyTypes };
                        map.Add(acr.SCP_ID.Value, data);
                    }
                    data.DatabasePoints.Add(acr.ACR_ID);
                    data.MercuryIndices.Add(acr.Mercury_ACR_Index.Value);
                }
            }
            foreach (var data in map.Values)
            {
                data.FirstMercuryIndex = data.MercuryIndices.Min();
                data.LastMercuryIndex = data.MercuryIndices.Max();
            }
            return map;
        }

        /// <summary>
        /// Subscribes to the status replies of the groups' controllers; an online controller is
        /// asked for its statuses, an offline one gives its cached reports and offline icons.
        /// </summary>
        public void SubscribeForUpdatesIfControllerOnline()
        {
            var controllers = GetControllers(_groups);
            var dataByController = GetFilterSpecData(_groups);

            var spec = new AccessHardwareStatusFilterSpec();
            spec.AddReplyType(_statusReplyTypes.ToArray());
            foreach (short controllerId in controllers)
                spec.AddPanelID(controllerId);

            _asi.EventClient.HardwareStatusEventReceived -= EventClientHardwareStatusEventReceived;
            _asi.EventClient.HardwareStatusEventReceived += EventClientHardwareStatusEventReceived;
            _asi.EventClient.SubscribeToHardwareStatusEvents(spec);
            _subscribed = true;

            foreach (short controllerId in controllers)
            {
                if (_asi.IsPanelOnline(controllerId))
                {
                    FilterSpecData data;
                    if (dataByController.TryGetValue(controllerId, out data))
                        IssueInitialStatusRequest(controllerId, data);
                }
                else
                {
                    var reports = UpdateCacheForOfflineController(controllerId);
                    if (reports != null)
                        foreach (var report in reports)
                            HandleReport(report, controllerId, true);
                }
            }
        }

        /// <summary>
        /// Stops listening to status replies.
        /// </summary>
        public void Cleanup()
        {
            if (_asi == null || !_subscribed)
                return;
            _asi.EventClient.HardwareStatusEventReceived -= EventClientHardwareStatusEventReceived;
            if (_asi.EventClient.IsAvailable)
                _asi.EventClient.UnsubscribeToHardwareStatusEvents();
            _subscribed = false;
        }

        private void HandleStatusRequestResult(IAsyncResult result)
        {
        }

        private void EventClientHardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
        {
            try
            {
                if (ValidReportType(statusEvent.ReplyType) && statusEvent.Reply.ReplyData is SCPReplyStatusReportBase report)
                    HandleReport(report, (short)statusEvent.Reply.PanelNumber, false);
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                AppContext.One.ExHandler.Handle(exception);
            }
        }

        /// <summary>
        /// Caches a status report under each point it carries, rolls the statuses up into every
        /// group and raises the new icons.
        /// </summary>
        private void HandleReport(SCPReplyStatusReportBase report, short controllerId, bool offline)
        {
            var statuses = report is SCPReplyAssetSrBase asset && asset.StatusReturnList != null
                ? asset.StatusReturnList
                : new List<DatabaseIdStatus> { report.StatusObject };

            foreach (var group in _groups)
            {
                var reportType = report is SCPReplySrMonitorPoint ? StatusReportType.MonitorPoint
                    : report is SCPReplySrAcr ? StatusReportType.Door
                    : group.ReportType;
                var ids = new List<short>();
                foreach (var status in statuses.Where(s => s != null))
                {
                    _statusCacheManager.ReplaceCachedStatusReport(report, reportType, controllerId, status.DatabaseId);
                    ids.Add(status.DatabaseId);
                }
                var map = new Dictionary<StatusReportType, List<short>> { { reportType, ids } };
                group.ProcessRolledUpStatus(_statusCacheManager, controllerId, map);

                GlobalIconUpdated?.Invoke(group.Node_ID, offline,
                    TelmeVan.Premisys.GlobalGroup.GetIconStatusID(group.RolledUpStatus(), (short)group.ReportType),
                    group.RolledUpHint());
            }
        }
    }
}
