/*
 * Builds, on first use, the sets of nodes the user can pick from: door and elevator readers with
 * their groups, or doors alone with door groups, keeping only nodes the current user may read.
 * Each method caches its query in a field, so later calls skip the database and return the same
 * query.
 */
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using TelmeVan.WcfClient;
using TriggerAction = TelmeVan.AccessUI.Objects.Global.TriggerAction;

namespace TelmeVan.AccessUI.Wizards
{
    /// <summary>
    /// Interaction logic for ActionWizardPageFunction.xaml
    /// </summary>
    public partial class ActionWizardPageFunction : PageFunction<TriggerAction>
    {
        private IQueryable<Node> LoadAccessControlReaders()
        {
            if (_queryAccessControlReader == null)
            {
                // UI_ID holds a type's full name. Readers are Door or Elevator nodes whose Node_ID
                // is also an ACR_ID. Groups are DoorGroup or ElevatorGroup nodes whose Node_ID is
                // a GlobalGroup_ID in the same namespace. Union drops any node reached by both
                // branches.
                _queryAccessControlReader = _context.Nodes.Join(_context.AccessControlReaders, nodes => nodes.Node_ID, acrs => acrs.ACR_ID, (nodes, acrs) => new { nodes, acrs }).
                    Where(pair => pair.nodes.UI_ID == typeof(Door).ToString() || 
                        pair.nodes.UI_ID == typeof(Elevator).ToString()).Select(pair => pair.nodes).Union(_context.Nodes.Join(_context.GlobalGroups, nodeGroup => 
                            nodeGroup.Node_ID, acrGroups => acrGroups.GlobalGroup_ID, (nodeGroup, acrGroups) => new { nodeGroup, acrGroups }).Where(groupPair => 
                                (groupPair.nodeGroup.UI_ID == typeof(DoorGroup).ToString() || groupPair.nodeGroup.UI_ID == typeof(ElevatorGroup).ToString()) && 
                                (int)groupPair.nodeGroup.NameSpace_ID == (int)groupPair.acrGroups.NameSpace_ID).Select(groupPair => 
                                    groupPair.nodeGroup));

                // ToList runs the joined query now, so the permission check, an ordinary method
                // call, runs in memory for each node. Because Where is deferred, that check is
                // repeated each time the cached result is enumerated.
                _queryAccessControlReader = _queryAccessControlReader.
            ToList().
            AsQueryable().
                    Where(nodeCurrent => GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Read));
            }
            return _queryAccessControlReader;
        }

        private IQueryable<Node> LoadDoors()
        {
            if (_queryDoor == null)
            {
                // Same shape as the reader query, but limited to Door nodes and DoorGroup groups.
                _queryDoor = _context.Nodes.Join(_context.AccessControlReaders, nodes => nodes.Node_ID, acrs => acrs.ACR_ID, (nodes, acrs) => new { nodes, acrs }).
                    Where(pair => pair.nodes.UI_ID == typeof(Door).ToString()).Select(pair => pair.nodes).
                    Union(_context.Nodes.Join(_context.GlobalGroups, nodeGroup => nodeGroup.Node_ID, doorGroups => doorGroups.GlobalGroup_ID, (nodeGroup, doorGroups) => new { nodeGroup, doorGroups }).
                        Where(groupPair => groupPair.nodeGroup.UI_ID == typeof(DoorGroup).ToString() && 
                            (int)groupPair.nodeGroup.NameSpace_ID == (int)groupPair.doorGroups.NameSpace_ID).
                                Select(groupPair => groupPair.nodeGroup));

                // Materialised and filtered by read permission, as in the reader query above.
                _queryDoor = _queryDoor.
            ToList().
            AsQueryable().
                Where(nodeCurrent => GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Read));
            }
            return _queryDoor;
        }
    }
}
