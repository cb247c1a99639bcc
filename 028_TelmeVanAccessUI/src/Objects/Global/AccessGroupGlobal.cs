using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// An access group of the global tree: the doors, readers and elevator floors a card holder
    /// may pass, each with its time zone, and the access levels built from them on each
    /// controller. Its rows are the PremiSys AccessGroup tables.
    /// </summary>
    public class AccessGroupGlobal : AccessBO
    {
        public AccessGroupGlobal(LinkNode linkNode) : base(linkNode)
        {
            AccessGroupID = linkNode.Id;
            Read();
        }

        public AccessGroupGlobal(int databaseId, object parent) : base(databaseId, parent)
        {
            AccessGroupID = (short)databaseId;
            ReadCreateIfAbsent();
        }

        /// <summary>
        /// An access group read from the database alone, as a card lists its groups.
        /// </summary>
        public AccessGroupGlobal(short accessGroupId) : base()
        {
            AccessGroupID = accessGroupId;
            ReadAssignments();
        }

        public short AccessGroupID { get; set; }

        /// <summary>
        /// Time zone of each door (ACR id); -1 where a door is not assigned.
        /// </summary>
        public Dictionary<short, short> DoorTimeZones { get; set; } = new Dictionary<short, short>();

        /// <summary>
        /// Time zone of each reader of the reader family of that name (ACR id).
        /// </summary>
        public Dictionary<short, short> RalvariaReaderTimeZones { get; set; } = new Dictionary<short, short>();

        /// <summary>
        /// For each elevator (ACR id), the time zone of each of its floors.
        /// </summary>
        public Dictionary<short, Dictionary<short, short>> ElevatorTimeZones { get; set; } = new Dictionary<short, Dictionary<short, short>>();

        /// <summary>
        /// The controllers whose access levels this group changes.
        /// </summary>
        public List<SCP> AffectedControllers
        {
            get { return AccessGroup.Controllers(AccessGroupID).Select(scp => new SCP(scp.SCP_ID)).ToList(); }
        }

        /// <summary>
        /// The controllers of the doors, readers and elevators assigned a time zone.
        /// </summary>
        public List<Premisys.SCP> GetAffectedControllers(List<AccessControlReader> allAcrs)
        {
            var acrIds = DoorTimeZones.Where(d => d.Value >= 0).Select(d => d.Key)
                .Concat(RalvariaReaderTimeZones.Where(d => d.Value >= 0).Select(d => d.Key))
                .Concat(ElevatorTimeZones.Keys).Distinct().ToList();
            var scpIds = allAcrs.Where(acr => acrIds.Contains(acr.ACR_ID) && acr.SCP_ID.HasValue)
                .Select(acr => acr.SCP_ID.Value).Distinct().ToList();
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                return context.SCPs.Where(scp => scpIds.Contains(scp.SCP_ID)).ToList();
            }
        }

        public List<AccessLevel> EnumerateAccessLevels()
        {
            return AccessGroup.AccessLevels(AccessGroupID);
        }

        public override void Read()
        {
            base.Read();
            ReadAssignments();
        }

        private void ReadAssignments()
        {
            DoorTimeZones = AccessGroup.EnumerateDoorAssignments(AccessGroupID);
            RalvariaReaderTimeZones = AccessGroup.EnumerateRalvariaReaderAssignments(AccessGroupID);
            ElevatorTimeZones = AccessGroup.EnumerateElevatorAssignments(AccessGroupID);
        }

        public override void Create()
        {
            base.Create();
            AccessGroup.Create(AccessGroupID);
        }

        public override void Delete()
        {
            AccessGroup.Delete(AccessGroupID);
            base.Delete();
        }

        /// <summary>
        /// Deletes the access group of a tree node with no loaded object, its node and the node's
        /// security; the controllers that held the group need a download.
        /// </summary>
        internal static Access.Common.DownloadStatus.DownloadChangeResult Delete(LinkNode linkNode)
        {
            var result = new Access.Common.DownloadStatus.DownloadChangeResult();
            result.ControllersAffected.AddRange(AccessGroup.Controllers(linkNode.Id).Select(scp => scp.SCP_ID));
            if (result.ControllersAffected.Count > 0)
            {
                result.ChangeType = Access.Common.DownloadStatus.DownloadChangeType.DownloadRequired;
            }
            AccessGroup.Delete(linkNode.Id);
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                context.ID_NodeDelete(linkNode.UiId, linkNode.Id, AppContext.One.Settings.Username);
            }
            linkNode.DeleteSecurity();
            return result;
        }

        /// <summary>
        /// No part of this program holds the access group's properties dialog.
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            return null;
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            return SecurityPermissionHelper.UserHasComponentPermissionForAccessGroup(_nodeId, permissionType);
        }
    }
}
