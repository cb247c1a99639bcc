/*
 * Builds the pick lists a trigger wizard page offers: buildings, resident doors, engage doors,
 * gateways, user groups and control points, all read from the shared _context. Node lists are
 * selected by matching UI_ID against the namespace-qualified name of a type. They are then fetched
 * into memory so GroupSecurity can drop entries the current user lacks Execute permission on. Each
 * list goes through AppendTheAnyNode before it is returned.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using TelmeVan.AccessUI.Objects.Global;
using Trigger = TelmeVan.AccessUI.Objects.Global.Trigger;
using Building = TelmeVan.AccessUI.Objects.Global.Building;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wizards
{
    /// <summary>
    /// Interaction logic for TriggerWizardPageFunction.xaml
    /// </summary>
    public partial class TriggerWizardPageFunction : PageFunction<Trigger>
    {
        /// <summary>
        /// For example, the Building alias resolves to TelmeVan.AccessUI.Objects.Global.Building,
        /// so typeof(Building).ToString() yields that full name, and only nodes whose UI_ID stores
        /// exactly that string match.
        /// </summary>
        private IQueryable<Node> LoadBuildings()
        {
            var nodes = from nodeCurrent in _context.Nodes
                        where nodeCurrent.UI_ID == typeof (Building).ToString()
                        select nodeCurrent;
            // ToList runs the database query at this point. The permission test is an ordinary
            // method call, so it is applied to the fetched rows in memory rather than inside the
            // query, and AsQueryable keeps the return type as IQueryable.
            nodes = (from nodeCurrent in nodes.ToList().AsQueryable() 
                    where GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Execute) 
                    select nodeCurrent);
            nodes = AppendTheAnyNode(nodes);
            return nodes;
        }

        private IQueryable<Node> LoadResidentDoors()
        {
            var nodes = from nodeCurrent in _context.Nodes
                        where nodeCurrent.UI_ID == typeof (ResidentDoor).ToString()
                        select nodeCurrent;
            nodes = (from nodeCurrent in nodes.ToList().AsQueryable()
                    where GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Execute)
                    select nodeCurrent);
            nodes = AppendTheAnyNode(nodes);
            return nodes;
        }

        private IQueryable<Node> LoadEngageDoors()
        {
            // Six lock types count as engage doors, and a node whose UI_ID equals any of their
            // names is kept.
            var nodes = from nodeCurrent in _context.Nodes
                        where nodeCurrent.UI_ID == typeof (LinkedEngageLock).ToString() ||
                              nodeCurrent.UI_ID == typeof (LinkedEngageLockLe).ToString() ||
                              nodeCurrent.UI_ID == typeof (LinkedEngageLockNde).ToString() ||
                              nodeCurrent.UI_ID == typeof (LinkedEngageLockRmru).ToString() ||
                              nodeCurrent.UI_ID == typeof (LinkedEngageLockSc).ToString() ||
                              nodeCurrent.UI_ID == typeof (LinkedEngageLockCte).ToString()
                        select nodeCurrent;
            nodes = (from nodeCurrent in nodes.ToList().AsQueryable() 
                    where GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Execute) 
                    select nodeCurrent);
            nodes = AppendTheAnyNode(nodes);
            return nodes;
        }

        private IQueryable<Node> LoadEngageGateways()
        {
            var nodes = from nodeCurrent in _context.Nodes
                        where nodeCurrent.UI_ID == typeof (Gateway).ToString()
                        select nodeCurrent;
            nodes = (from nodeCurrent in nodes.ToList().AsQueryable()
                    where GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Execute)
                    select nodeCurrent);
            nodes = AppendTheAnyNode(nodes);
            return nodes;
        }

        private IQueryable<Group> LoadUserGroups()
        {
            // Unlike the node lists, groups get no per-object permission check, and this query
            // stays unexecuted until the caller enumerates it.
            var userGroups = from groups in _context.Groups select groups;
            userGroups = AppendTheAnyNode(userGroups);
            return userGroups;
        }

        private IQueryable<Node> LoadControlPoints()
        {
            // A plain control point must also have a row in ControlPoints with the same ID, and
            // the inner join drops nodes without one.
            var controlPointNodes = from nodes in _context.Nodes
                                join controlPoints in _context.ControlPoints on nodes.Node_ID equals controlPoints.ControlPoint_ID
                                where nodes.UI_ID == typeof(ControlPoint).ToString()
                                select nodes;
            // A global control-point group must match a GlobalGroups row on both ID and
            // NameSpace_ID, with the namespaces compared as ints.
            var controlGroupNodes = from nodeGroup in _context.Nodes
                                join controlGroups in _context.GlobalGroups on nodeGroup.Node_ID equals controlGroups.GlobalGroup_ID
                                where nodeGroup.UI_ID == typeof(ControlPointGlobal).ToString() &&
                                      (int)nodeGroup.NameSpace_ID == (int)controlGroups.NameSpace_ID
                                select nodeGroup;

            // Union merges the two sets and removes duplicates, so a node matched by both queries
            // appears once. ToList then executes the combined query before the in-memory
            // permission filter.
            var items = controlPointNodes.Union(controlGroupNodes);
            var result = items.ToList().AsQueryable();
            result = (from nodeCurrent in result
                    where GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Execute)
                    select nodeCurrent);
            result = AppendTheAnyNode(result);
            return result;
        }
    }
}
