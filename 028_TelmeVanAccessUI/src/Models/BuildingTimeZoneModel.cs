/*
 * Lists time zones as building members: every time zone, or with a building id only those linked
 * to that building. Each is unselected and filtered by read permission for users who are not
 * security administrators.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Models
{
    public class BuildingTimeZoneModel : BuildingMemberModel
    {
        private const string TimeZoneClassName = "TelmeVan.AccessUI.TimeZone";

        public BuildingTimeZoneModel(bool selected, short nodeId, short namespaceId, string name)
            : base(selected, nodeId, namespaceId, name)
        {
        }

        public static IEnumerable<BuildingTimeZoneModel> GetTimeZones(short? buildingId = null)
        {
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var isSecurityAdmin = System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator);
                // This list of every time zone is replaced below when a building id is given.
                var timeZones = (from tz in dataContext.Nodes
                                 where tz.NameSpace_ID == (short)NamespaceMap.Namespace.TimeZone
                                 select new BuildingTimeZoneModel(false, tz.Node_ID, tz.NameSpace_ID, tz.Name)).ToList();
                if (buildingId.HasValue)
                {
                    // The join on namespace and node id keeps the time-zone nodes that have a
                    // BuildingMembers row for this building.
                    timeZones = (from n in dataContext.Nodes
                                 join bm in dataContext.BuildingMembers on new {Namespace_Id = n.NameSpace_ID, Node_Id = n.Node_ID} equals
                                     new {bm.Namespace_Id, bm.Node_Id}
                                 where n.NameSpace_ID == (short) NamespaceMap.Namespace.TimeZone &&
                                       (int?) bm.Building_Id == buildingId
                                 select new BuildingTimeZoneModel(false, n.Node_ID, n.NameSpace_ID, n.Name)).ToList();
                }

                // Both queries are materialized with ToList before the data context is disposed.
                // The permission check then runs in memory and is skipped for security
                // administrators.
                return timeZones.Where(l =>
                                       isSecurityAdmin ||
                                       GroupSecurity.UserHasObjectPermission(l.NodeId, TimeZoneClassName, AccessPermissionType.Read))
                                .ToList();
            }
        }
    }
}
