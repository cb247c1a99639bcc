using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Caching;
using TelmeVan.AccessUI.AreaControl;
using TelmeVan.AccessUI.PropertiesDialogs.Global;
using TelmeVan.AccessUI.Security;
using TelmeVan.AccessUI.Statuses;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using Newtonsoft.Json;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// Data object holder for the Elevator Floor Group Object in the Premisys Server
    /// </summary>
    public class ElevatorFloorGroup : StatusableGlobalGroup
    {

        /// <summary>
        /// Every constructor passes this same on/off pair to the base class, with -1 in the other
        /// two slots.
        /// </summary>
        private const short GROUP_STATUS_OFF = 500;
        private const short GROUP_STATUS_ON = 501;


        /// <summary>
        /// Creates a new ElevatorFloorGroup for the new Global Group that will be added
        /// </summary>
        public ElevatorFloorGroup(short databaseId)
            : base(databaseId, null, GROUP_STATUS_ON, -1, GROUP_STATUS_OFF, -1)
        {
        }

        public ElevatorFloorGroup(LinkNode linkNode)
            : base(linkNode, GROUP_STATUS_ON, -1, GROUP_STATUS_OFF, -1)
        {
        }


        /// <summary>
        /// Creates a new ElevatorFloorGroup for a new Global Group that will be added
        /// </summary>
        public ElevatorFloorGroup(short databaseId, object parent)
            : base(databaseId, parent, null, GROUP_STATUS_ON, -1, GROUP_STATUS_OFF, -1)
        {
        }

        /// <summary>
        /// Creates a new Group based off of a database load.
        /// </summary>
        public ElevatorFloorGroup(short databaseId, short pointNamespaceId, object parent, List<short> points)
            : base(databaseId, parent, points, GROUP_STATUS_ON, -1, GROUP_STATUS_OFF, -1)
        {
        }

        public override StatusReportType ReportType
        {
            get { return StatusReportType.ElevatorFloorStatusReport; }
        }


        /// <summary>
        /// Gets the Properties Dialog for the Elevator Floor Group
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog gets the flag's value from before this call, so only the first call can
            // see a non-edit value; every later call opens in edit mode.
            ElevatorFloorGroupProperties ret = new ElevatorFloorGroupProperties(this, isEditMode);

            isEditMode = true;

            return ret;
        }

        /// <summary>
        /// returns the actions for the Elevator Floor Group
        /// </summary>
        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new ElevatorFloorGroupAction(this, methods);
        }

        /// <summary>
        /// All the points in an Elevator Floor Group must have the same NameSpaceId, which is determined here
        /// </summary>
        /// <param name="context">the PremisysDataContext used to access the database from the client</param>
        /// <returns></returns>
        protected override short GetPointNamespaceId(PremisysDataContext context)
        {
            // First() throws if no namespace row has the ElevatorFloor type name as its UI_ID.
            var nameSpace =
                (from namespaces in context.NameSpaces
                 where namespaces.UI_ID == typeof(ElevatorFloor).ToString()
                 select namespaces.NameSpace_ID).First();
            return (nameSpace);
        }

        public override int WerePointsDeleted()
        {
            // An empty AllPoints returns 3. Otherwise the result is the value for the last point
            // checked, since each point overwrites it.
            int result = 3;

            foreach (short pointId in AllPoints)
            {
                result = WasDataChanged(typeof(ElevatorFloor).ToString(), pointId);
                // A 2 ends the scan, so it is returned even if later points would give another
                // value.
                if (result == 2)
                {
                    break;
                }
            }

            return result;
        }

        /// <summary>
        /// Override method from StatusableGlobalGroup.
        /// Applies object level permission as defined for the ElevatorFloorGroup (based on selected Area).
        /// </summary>
        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            // Starting from true, the result is simply the helper's answer for this group's node.
            bool permissionGranted = true;

            // get the current Area for the Group point and verify that the
            // current User has 'permissionType' permission for that Area or child Areas
            permissionGranted &= SecurityPermissionHelper.UserHasComponentPermissionForGlobalGroupElevatorFloorPoint(_nodeId, permissionType);

            return permissionGranted;
        }

        public override void ProcessRolledUpStatus(StatusCacheManager cacheManager, short controllerId, Dictionary<StatusReportType, List<short>> mapReportTypeToPointIdsToUpdate)
        {
            List<short> pointsToUpdate = new List<short>();

            if (mapReportTypeToPointIdsToUpdate.ContainsKey(StatusReportType.ElevatorFloorStatusReport))
            {
                pointsToUpdate = mapReportTypeToPointIdsToUpdate[StatusReportType.ElevatorFloorStatusReport];
            }

            // Cleared before the loop, so a point with no cached report ends up with no status
            // entry rather than keeping an old one.
            PointStatuses.Clear();
            foreach (short point in Points)
            {
                var overRideTimeZoneInfo = ElevatorFloor.GetOverrideTimezone(point);

                PointState pointStatusRollUp = PointState.Unset;

                // The cache is keyed by the floor's override timezone ID, not the point ID, so
                // floors sharing a timezone read the same report.
                var statusReportReceived = cacheManager.GetStatusReportFromCache(StatusReportType.ElevatorFloorStatusReport, controllerId, overRideTimeZoneInfo.OverRideTimeZone_ID);

                if (statusReportReceived != null)
                {
                    var statusReportAssetDetail = (SCPReplySrTimezone)statusReportReceived;

                    // Only the first entry of the report is used; its name and ID are replaced
                    // with the timezone's so the status is labelled by that timezone.
                    DatabaseIdStatus timezoneStatus = statusReportAssetDetail.StatusReturnList.FirstOrDefault();
                    timezoneStatus.Name = overRideTimeZoneInfo.Name;
                    timezoneStatus.DatabaseId = overRideTimeZoneInfo.Node_ID;

                    //Retrieve status for the Elevator Floor
                    pointStatusRollUp = PointStatusHelper.RetrieveElevatorFloorStatus(statusReportAssetDetail.StatusReturnList.FirstOrDefault().Status);

                    SetPointStatus(controllerId, timezoneStatus, pointStatusRollUp, StatusReportType.ElevatorFloorStatusReport);
                }
            }
        }
    }
}
