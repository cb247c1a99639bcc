using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Caching;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Lorribex.CacheManager;
using TelmeVan.Premisys;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;

namespace TelmeVan.AccessUI.Objects.Global
{
    public class MonitorPointGlobal : StatusableGlobalGroup
    {
        private const short MP_GROUP_STATUS_SECURE = 16;
        private const short MP_GROUP_STATUS_ALARM = 8;
        private const short MP_GROUP_STATUS_MASKED = 16;
        private const short MP_GROUP_STATUS_SEMIMASKED = 32;
        public override StatusReportType ReportType => StatusReportType.MonitorPointGroup;

        /// <summary>
        /// The base receives the codes in the order secure, masked, alarm, semi-masked.
        /// </summary>
        public MonitorPointGlobal(LinkNode linkNode) : base(linkNode, MP_GROUP_STATUS_SECURE, 
            MP_GROUP_STATUS_MASKED, MP_GROUP_STATUS_ALARM, MP_GROUP_STATUS_SEMIMASKED)
        {
        }

        public MonitorPointGlobal(short databaseId, object parent) : base(databaseId, parent, MP_GROUP_STATUS_SECURE,
            MP_GROUP_STATUS_MASKED, MP_GROUP_STATUS_ALARM, MP_GROUP_STATUS_SEMIMASKED)
        {
        }

        protected override short GetPointNamespaceId(PremisysDataContext context)
        {
            // This is the monitor point counterpart of the elevator lookup. It throws when the
            // namespace row is missing.
            var pointNamespaceId = context.NameSpaces.Where((namespaces => namespaces.UI_ID == typeof(MonitorPoint).ToString())).Select(namespaces => namespaces.NameSpace_ID).First();
            return pointNamespaceId;
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            var dialog = new TelmeVan.AccessUI.PropertiesDialogs.Global.MonitorPointGlobalProperties(this, isEditMode);
            isEditMode = true;
            
            return dialog;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new TelmeVan.AccessUI.Actions.Global.MonitorPointGlobalActions(this, methods);
        }

        public override int WerePointsDeleted()
        {
            var dataChgState = (int)DataChangeState.NotModified;
            foreach (var point in AllPoints)
            {
                dataChgState = base.WasDataChanged(typeof(MonitorPoint).ToString(), point);
                if (dataChgState == (int)DataChangeState.Deleted)
                    break;
            }
            return dataChgState;
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            var permitted = true;
            permitted &= SecurityPermissionHelper.UserHasComponentPermissionForGlobalGroupMonitorPoint(_nodeId, permissionType);
            
            return permitted;
        }

        /// <summary>
        /// Any points that belong to this Global Group and have changed their status since the last poll (and have had their
        /// current status retrieved) will have their status updated.
        /// </summary>
        public override void ProcessRolledUpStatus(
            StatusCacheManager cacheManager,
            short controllerId,
            Dictionary<StatusReportType, List<short>> mapReportTypeToPointIdsToUpdate)
        {
            // When the map has no MonitorPoint entry, this empty list ensures that no member gets
            // updated.
            var pointIdsForReportType = new List<short>();
            
            // Get the list of objects (from the given report type) that need to be updated - this collection may
            // contain points that don't belong to the global group
            if (mapReportTypeToPointIdsToUpdate.ContainsKey(StatusReportType.MonitorPoint))
            {
                pointIdsForReportType = mapReportTypeToPointIdsToUpdate[StatusReportType.MonitorPoint];
            }

            // Get the status of each point (from the given report type) that belongs to the global group and need to be updated
            foreach (short pointId in Points)
            {
                // Only points that are both in this group and in the changed list are looked up in
                // the cache.
                if (pointIdsForReportType.Contains(pointId))
                {
                    var status = PointState.Unknown;
                    
                    // Get current status of the given point:
                    var statusReport = cacheManager.GetStatusReportFromCache(
                        StatusReportType.MonitorPoint, controllerId, pointId);

                    // The pattern match also rejects null, so a point with no cached report, or a
                    // report of another type, is skipped.
                    if (statusReport != null && statusReport is SCPReplySrMonitorPoint monitorPointStReport)
                    {
                        // Check to see if any of the point statuses from this report belong to this monitor point:
                        if (monitorPointStReport.StatusReturnList != null)
                        {
                            // A report can carry several id/status pairs, so the pair for this
                            // point has to be found.
                            foreach (DatabaseIdStatus idStatusPair in monitorPointStReport.StatusReturnList)
                            {
                                if (idStatusPair.DatabaseId == pointId)
                                {
                                    // The cached raw status is translated here, and that
                                    // translated state is what gets applied. Unknown is never
                                    // applied, because the status is set only after a match.
                                    status =
                                        PointStatusHelper.RetrieveMonitorPointStatus(idStatusPair.Status);
                                    
                                    // Update the status of this point, based upon the be rolled-up status
                                    SetPointStatus(controllerId, idStatusPair, status, StatusReportType.MonitorPoint);
                                    // Only the first pair with a matching id is applied.
                                    break;
                                }
                            }                            
                        }
                    }
                }
            }
        }
    }
}
