/*
 * Keeps a global group of doors and rolls its doors' live status into one icon state. Only a
 * secure and an alarm code are passed to the base, so the rolled-up status is alarm when any door
 * reports Alarm or Off, and secure otherwise. Door statuses come from cached ACR reports in
 * ProcessRolledUpStatus, which records each one through the base's SetPointStatus.
 */
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Caching;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.AccessUI.Actions.Global;
using TelmeVan.AccessUI.PropertiesDialogs.Global;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// A global group of doors, whose icon rolls up the status of its doors.
    /// </summary>
    public class DoorGroup : StatusableGlobalGroup
    {
        /// <summary>
        /// The group's codes in the order secure, masked, alarm, semi-masked: those of a door's
        /// point state (PointState), a door group having no masked states of its own.
        /// </summary>
        private const short GROUP_STATUS_DOOR_SECURE = (short)PointState.Secure;
        private const short GROUP_STATUS_DOOR_ALARM = (short)PointState.Alarm;

        /// <summary>
        /// Masked and semi-masked are -1, so RolledUpStatus skips both of those checks.
        /// </summary>
        public DoorGroup(LinkNode linkNode)
            : base(linkNode, GROUP_STATUS_DOOR_SECURE, -1, GROUP_STATUS_DOOR_ALARM, -1)
        {
        }

        public DoorGroup(short databaseId, object parent)
            : base(databaseId, parent, GROUP_STATUS_DOOR_SECURE, -1, GROUP_STATUS_DOOR_ALARM, -1)
        {
        }

        public override StatusReportType ReportType => StatusReportType.Door;

        protected override short GetPointNamespaceId(PremisysDataContext context)
        {
            // The Door namespace row is found by the Door type's full name as its UI_ID; First
            // throws when no such row exists.
            return context.NameSpaces.Where(namespaces => namespaces.UI_ID == typeof(Door).ToString())
                .Select(namespaces => namespaces.NameSpace_ID).First();
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog gets the current edit flag, and every later call passes true.
            var dialog = new DoorGroupProperties(this, isEditMode);
            isEditMode = true;
            return dialog;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new DoorGroupActions(this, methods);
        }

        public override int WerePointsDeleted()
        {
            var dataChgState = (int)DataChangeState.NotModified;
            // Stops at the first deleted door; otherwise the result is the state of the last door
            // checked, and NotModified when the group has no points.
            foreach (var point in AllPoints)
            {
                dataChgState = WasDataChanged(typeof(Door).ToString(), point);
                if (dataChgState == (int)DataChangeState.Deleted)
                    break;
            }
            return dataChgState;
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            return SecurityPermissionHelper.UserHasComponentPermissionForDoorGroup(_nodeId, permissionType);
        }

        /// <summary>
        /// Each member door listed in the map takes the state of its cached door report.
        /// </summary>
        public override void ProcessRolledUpStatus(StatusCacheManager cacheManager, short controllerId,
            Dictionary<StatusReportType, List<short>> mapReportTypeToPointIdsToUpdate)
        {
            List<short> pointIds;
            // Nothing is done when the update map lists no door ids.
            if (!mapReportTypeToPointIdsToUpdate.TryGetValue(StatusReportType.Door, out pointIds))
                return;
            foreach (short pointId in Points.Where(pointIds.Contains))
            {
                // A missing report, or one that is not an ACR reply, leaves that door's last
                // status as it was.
                if (cacheManager.GetStatusReportFromCache(StatusReportType.Door, controllerId, pointId) is SCPReplySrAcr report)
                {
                    var status = PointStatusHelper.RetrieveDoorPointStatus(report.AccessPointStatus, report.DoorStatus);
                    // Without a status object, the door is recorded under its own id but with the
                    // group's Name as its name, and RolledUpHint then shows that name.
                    SetPointStatus(controllerId, report.StatusObject ?? new DatabaseIdStatus(pointId, report.AcrNumber, Name, report.DoorStatus), status, StatusReportType.Door);
                }
            }
        }
    }
}
