/*
 * Builds the node lists that a trigger wizard page offers for time zones, access areas and other
 * triggers. Each loader joins its own table to Nodes on matching ID and keeps nodes whose UI_ID
 * equals the expected type name. It then runs the query with ToList and keeps only nodes the
 * current user may read. Access areas and triggers then get one more node from AppendTheAnyNode,
 * while the time-zone loader may hide the add-time-zone button.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wizards
{
    public partial class TriggerWizardPageFunction
    {
        private IQueryable<Node> LoadTimeZones()
        {
            // The join keeps only nodes that have a matching TimeZones row, and the pair is
            // reduced to its node on the next statement.
            var query = from timeZones in _context.TimeZones
                        join nodes in _context.Nodes on timeZones.TimeZone_ID equals nodes.Node_ID
                        select new { timeZones, nodes };
            IQueryable<Node> nodeCollection =
                query.Select(h => h.nodes).Where(nodeCurrent => nodeCurrent.UI_ID == typeof(TimeZone).ToString());
            // OverwriteCurrentValues reloads these nodes from the database and replaces any values
            // the context already holds, so the permission check sees current data.
            _context.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, nodeCollection);
            // ToList runs the database query first, so the permission check, which is ordinary
            // .NET code, runs in memory instead of being translated to SQL.
            nodeCollection =
                from nodeCurrent in nodeCollection.ToList().AsQueryable()
                where GroupSecurity.UserHasObjectPermission((int)nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.ReadAccess)
                select nodeCurrent;
            // With no asset collection the button's visibility is left as it was.
            if (_assetCollection != null)
            {
                if (_assetCollection.TimeZones != null)
                {
                    var timeZones = _assetCollection.TimeZones;
                    // The button is hidden when the user lacks OpenForChange on the time-zone
                    // collection, and also when that collection is null.
                    if (!timeZones.UserHasPermission(AccessPermissionType.OpenForChange))
                    {
                        _buttonAddTimeZone.Visibility = Visibility.Hidden;
                    }
                }
                else
                {
                    _buttonAddTimeZone.Visibility = Visibility.Hidden;
                }
            }
            return nodeCollection;
        }

        private IQueryable<Node> LoadAccessAreas()
        {
            var query = from accessAreas in _context.AccessAreas
                        join nodes in _context.Nodes on accessAreas.AccessArea_ID equals nodes.Node_ID
                        select new { accessAreas, nodes };
            IQueryable<Node> nodeCollection =
                from nodeCurrent in query.Select(h => h.nodes).Where(nodeCurrent => nodeCurrent.UI_ID == typeof(AccessArea).ToString())
                            .ToList().AsQueryable()
                where GroupSecurity.UserHasObjectPermission((int)nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.ReadAccess)
                select nodeCurrent;
            // The extra node is added after the ReadAccess filter, so that filter does not check
            // it.
            nodeCollection = AppendTheAnyNode(nodeCollection);
            return nodeCollection;
        }

        private IQueryable<Node> LoadTriggers()
        {
            IQueryable<Node> nodeCollection;
            // The two branches differ only in whether system-generated triggers are filtered out.
            if (!AppContext.One.Settings.ShowSystemGeneratedNodes)
            {
                var query = from triggers in _context.GlobalTriggers
                            join nodes in _context.Nodes on triggers.GlobalTrigger_ID equals nodes.Node_ID
                            select new { triggers, nodes };
                // Excluding _trigger.Node_ID keeps the trigger being edited out of its own list.
                nodeCollection =
                    from nodeCurrent in query.Select(h => h.nodes).Where(
                        nodeCurrent =>
                        nodeCurrent.UI_ID == typeof(Objects.Global.Trigger).ToString()
                        && nodeCurrent.Node_ID != _trigger.Node_ID
                        && nodeCurrent.IsSystemGenerated == false)
                    select nodeCurrent;
            }
            else
            {
                var query = from triggers in _context.GlobalTriggers
                            join nodes in _context.Nodes on triggers.GlobalTrigger_ID equals nodes.Node_ID
                            select new { triggers, nodes };
                nodeCollection =
                    from nodeCurrent in query.Select(h => h.nodes)
                        .Where(nodeCurrent => nodeCurrent.UI_ID == typeof(Objects.Global.Trigger).ToString() &&
                               nodeCurrent.Node_ID != _trigger.Node_ID)
                    select nodeCurrent;
            }

            nodeCollection =
                from nodeCurrent in nodeCollection.ToList().AsQueryable()
                where GroupSecurity.UserHasObjectPermission((int)nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.ReadAccess)
                select nodeCurrent;

            // As with access areas, the appended node skips the permission filter above.
            nodeCollection = AppendTheAnyNode(nodeCollection);
            return nodeCollection;
        }
    }
}
