/*
 * Builds the lists of nodes a trigger wizard page can offer for monitor points, access control
 * readers and cabinets, each from the shared _context data context. Each loader queries Nodes by
 * the full type name stored in UI_ID, unions individual objects with matching groups where it has
 * them, and keeps only nodes passing GroupSecurity.UserHasObjectPermission before handing the list
 * to AppendTheAnyNode.
 */
using System.Data.Linq;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using TelmeVan.AccessUI.Global;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common;
using TelmeVan.Common.BindingModels;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using TelmeVan.Scheduling.UI;
using TriggerType = TelmeVan.Premisys.TriggerType;
using TelmeVan.Common.Lingual;
using TelmeVan.Common.Lingual.Controls;

namespace TelmeVan.AccessUI.Wizards
{
    public partial class TriggerWizardPageFunction
    {
        /// <summary>
        /// Loads the monitor points.
        /// </summary>
        private IQueryable<Node> LoadMonitorPoints()
        {
            // Only top-level monitor points qualify; a node whose Parent_NameSpace_ID is set is
            // excluded. The join keeps only nodes that also have a MonitorPoints row with the same
            // ID.
            var monitorList = from nodes in _context.Nodes
                              join monitorPoints in _context.MonitorPoints
                              on nodes.Node_ID equals monitorPoints.MonitorPoint_ID
                              where nodes.UI_ID == typeof(MonitorPoint).ToString()
                              && nodes.Parent_NameSpace_ID == null
                              select nodes;
            // A group node counts only when its own NameSpace_ID, cast to int, equals the
            // namespace recorded on its GlobalGroups row.
            var monitorGroupList = from nodeGroup in _context.Nodes
                                   join monitorGroup in _context.GlobalGroups
                                   on nodeGroup.Node_ID equals monitorGroup.GlobalGroup_ID
                                   where nodeGroup.UI_ID == typeof(MonitorPointGlobal).ToString()
                                   && (int)nodeGroup.NameSpace_ID == monitorGroup.NameSpace_ID
                                   select nodeGroup;
            // Union is a set operation, so a node matched by both queries appears once.
            monitorList = monitorList.Union(monitorGroupList);
            // ToList runs the database query here, so the permission check runs in memory on each
            // node. The Where over AsQueryable is deferred, so the check runs again every time the
            // result is enumerated.
            monitorList = monitorList.ToList().AsQueryable()
                .Where(nodeCurrent => GroupSecurity.UserHasObjectPermission((int)nodeCurrent.Node_ID,
                    nodeCurrent.UI_ID, AccessPermissionType.None));
            monitorList = AppendTheAnyNode(monitorList);
            return monitorList;
        }

        /// <summary>
        /// Loads the access control readers.
        /// </summary>
        private IQueryable<Node> LoadAccessControlReaders()
        {
            // Doors and elevators share this query and are joined to AccessControlReaders by ID;
            // unlike monitor points, there is no parent-namespace filter.
            var accessReadersList = from nodes in _context.Nodes
                                    join acrs in _context.AccessControlReaders
                                    on nodes.Node_ID equals acrs.ACR_ID
                                    where nodes.UI_ID == typeof(Door).ToString()
                                    || nodes.UI_ID == typeof(Elevator).ToString()
                                    select nodes;
            var acrGroupsList = from nodeGroup in _context.Nodes
                                join acrGroups in _context.GlobalGroups
                                on nodeGroup.Node_ID equals acrGroups.GlobalGroup_ID
                                where (nodeGroup.UI_ID == typeof(DoorGroup).ToString()
                                    || nodeGroup.UI_ID == typeof(ElevatorGroup).ToString())
                                    && (int)nodeGroup.NameSpace_ID == acrGroups.NameSpace_ID
                                select nodeGroup;
            accessReadersList = accessReadersList.Union(acrGroupsList);
            // As with monitor points, the query runs at ToList and the permission filter is
            // re-evaluated on each enumeration.
            accessReadersList = accessReadersList.ToList().AsQueryable()
                .Where(nodeCurrent => GroupSecurity.UserHasObjectPermission((int)nodeCurrent.Node_ID,
                    nodeCurrent.UI_ID, AccessPermissionType.None));
            accessReadersList = AppendTheAnyNode(accessReadersList);
            return accessReadersList;
        }

        /// <summary>
        /// Loads the cabinets.
        /// </summary>
        private IQueryable<Node> LoadCabinets()
        {
            // Cabinets have no group query and no join, so every node with the cabinet UI_ID is a
            // candidate.
            var cabinetList = from nodes in _context.Nodes
                              where nodes.UI_ID == typeof(Objects.Cabinet).ToString()
                              select nodes;
            cabinetList = cabinetList.ToList().AsQueryable()
                .Where(nodeCurrent => GroupSecurity.UserHasObjectPermission((int)nodeCurrent.Node_ID,
                    nodeCurrent.UI_ID, AccessPermissionType.None));
            cabinetList = AppendTheAnyNode(cabinetList);
            return cabinetList;
        }


    }
}
