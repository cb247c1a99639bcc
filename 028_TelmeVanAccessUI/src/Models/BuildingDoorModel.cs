/*
 * Builds door rows for a building from two sources: linked lock devices fetched through a service
 * client, and controller doors read straight from the database. Both paths drop doors the current
 * user may not read, unless the user is a security administrator. Each model records whether the
 * door is locked out, with lockout forced off for namespaces that do not support it, and supplies
 * the matching mode tooltip.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using System.Threading;
using TelmeVan.WcfClient;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Common.Security;
using TelmeVan.WcfClient.CornwallService;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Models
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    /// <summary>
    /// This model represents a door to be added to a building
    /// </summary>
    [DataContract]
    public class BuildingDoorModel : BuildingMemberModel
    {
        private bool _isLockout;
        /// <summary>
        /// Door namespaces that cannot be locked out; both the IsLockout setter and
        /// GetModeToolTipText check this list.
        /// </summary>
        private static readonly List<short> _lockoutUnsupportedNamespaces = new List<short>
        {
            NamespaceMap.Namespace.AceUnlimitedDoor,
            NamespaceMap.Namespace.EpIIDevice,
            NamespaceMap.Namespace.EpIIIDevice,
            NamespaceMap.Namespace.ACE_UnlimitedDoor_CTE
        };

        public BuildingDoorModel(bool selected, short nodeId, short namespaceId, string name, string site, string controllerOrGateway, bool isLockout)
            : base(selected, nodeId, namespaceId, name)
        {
            Site = site;
            ControllerOrGateway = controllerOrGateway;
            // This runs after the base constructor has set NamespaceId, so the setter's namespace
            // check sees the right value.
            IsLockout = isLockout;
        }

        [DataMember]
        public string Site { get; set; }

        [DataMember]
        public string ControllerOrGateway { get; set; }

        [DataMember]
        public bool IsLockout
        {
            get { return _isLockout; }
            // Setting true on an unsupported namespace stores false.
            set { _isLockout = !_lockoutUnsupportedNamespaces.Contains(NamespaceId) && value; }
        }

        /// <summary>
        /// Permission class names for each lock namespace, looked up only for non-administrators. A
        /// namespace with no entry makes the lookup throw KeyNotFoundException.
        /// </summary>
        private static readonly Dictionary<short, string> NamespaceClassNameMap =
            new Dictionary<short, string>
            {
                {NamespaceMap.Namespace.AceUnlimitedDoor, "TelmeVan.AccessUI.LinkedEngageLockNde"},
                {NamespaceMap.Namespace.EpIIDevice, "TelmeVan.AccessUI.LinkedEngageLockSc"},
                {NamespaceMap.Namespace.EpIIIDevice, "TelmeVan.AccessUI.LinkedEngageLockLe"},
                {NamespaceMap.Namespace.EpIIIRMRUnlimited, "TelmeVan.AccessUI.LinkedEngageLockRmru"},
                {NamespaceMap.Namespace.ACE_UnlimitedDoor_CTE, "TelmeVan.AccessUI.LinkedEngageLockCte"}
            };

        public static IEnumerable<BuildingDoorModel> GetLinkedEngageDevices(List<short> namespaceIds, short? buildingId = null)
        {
            var isSecurityAdmin = System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator);
            using (var cornwallServiceClient = ServiceClientHelper.GetCornwallServiceClient())
            {
                var engageLocks =
                    from s in cornwallServiceClient.GetEngageLinkedDevicesForBuildings(namespaceIds, EngageDeviceType.Lock, buildingId)
                    select new BuildingDoorModel(s.Selected, s.NodeId, s.NamespaceId, s.Name, s.Site, s.ControllerOrGateway, s.IsLockout);
                // The first ToList runs the service call and builds the models while the client is
                // still open. The || short-circuits, so administrators never reach the permission
                // check.
                return engageLocks.ToList()
                    .Where(l => isSecurityAdmin ||
                    GroupSecurity.UserHasObjectPermission(l.NodeId, NamespaceClassNameMap[l.NamespaceId], Common.Security.AccessPermissionType.Read))
                    .ToList();
            }
        }

        /// <summary>
        /// The controllers' doors (namespace 70, as the lockdown procedures read them) as building
        /// members: with allDoors every door, selected when it belongs to the building, else the
        /// building's doors alone. Security administrators see every door; other users the doors
        /// they may read.
        /// </summary>
        public static IEnumerable<BuildingDoorModel> GetMercuryDoors(short buildingId, bool allDoors)
        {
            var isSecurityAdmin = Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator);
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // This building's door members, keyed by node id. A door found here is selected
                // and may carry lockout.
                var members = db.BuildingMembers.Where(m => m.Building_Id == buildingId && m.Namespace_Id == NameSpaceIdEnum.Door).ToDictionary(m => m.Node_Id);
                // Door, controller and site names are loaded once and keyed by (namespace, node
                // id), so every lookup inside the loop runs in memory.
                var names = db.Nodes.Where(n => n.NameSpace_ID == NameSpaceIdEnum.Door || n.NameSpace_ID == NameSpaceIdEnum.SCP || n.NameSpace_ID == NameSpaceIdEnum.Site)
                    .ToList().ToDictionary(n => System.Tuple.Create(n.NameSpace_ID, n.Node_ID), n => n.Name);
                var siteOfScp = db.SCPs.ToList().ToDictionary(s => s.SCP_ID, s => s.SITE_ID);
                var doors = new List<BuildingDoorModel>();
                foreach (var acr in db.AccessControlReaders.ToList())
                {
                    string name;
                    // A reader with no door node name is left out.
                    if (!names.TryGetValue(System.Tuple.Create(NameSpaceIdEnum.Door, acr.ACR_ID), out name))
                        continue;
                    BuildingMember member;
                    var isMember = members.TryGetValue(acr.ACR_ID, out member);
                    if (!allDoors && !isMember)
                        continue;
                    if (!isSecurityAdmin && !GroupSecurity.UserHasObjectPermission(acr.ACR_ID, typeof(Door).ToString(), Common.Security.AccessPermissionType.Read))
                        continue;
                    // A reader with no controller gets -1, which matches no entry, so its
                    // controller and site stay null.
                    var scpId = acr.SCP_ID ?? -1;
                    string controller, site = null;
                    names.TryGetValue(System.Tuple.Create(NameSpaceIdEnum.SCP, scpId), out controller);
                    short? siteId;
                    // The site name is looked up only when the controller's row exists and has a
                    // site id.
                    if (siteOfScp.TryGetValue(scpId, out siteId) && siteId.HasValue)
                        names.TryGetValue(System.Tuple.Create(NameSpaceIdEnum.Site, siteId.Value), out site);
                    // member is read only when isMember is true; for a non-member, lockout is
                    // false.
                    doors.Add(new BuildingDoorModel(isMember, acr.ACR_ID, NameSpaceIdEnum.Door, name, site, controller, isMember && member.IsLockout));
                }
                return doors;
            }
        }

        public string GetModeToolTipText()
        {
            // Unsupported namespaces always get the lockdown text. Other namespaces get the
            // lockout-and-lockdown text only while IsLockout is true.
            return _lockoutUnsupportedNamespaces.Contains(NamespaceId)
                ? Properties.Resources.BuildingDoorModel_GetModeToolTipText_Lockdown_mode
                : IsLockout
                    ? Properties.Resources.BuildingDoorModel_GetModeToolTipText_Lockout___Lockdown_mode
                    : Properties.Resources.BuildingDoorModel_GetModeToolTipText_Lockdown_mode;
        }
    }
}
