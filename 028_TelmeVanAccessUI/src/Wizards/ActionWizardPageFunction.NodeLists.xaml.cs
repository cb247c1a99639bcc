/*
 * Builds the node lists the action wizard offers for control points, time zones, access areas and
 * alarm point groups. Each loader joins `_context.Nodes` with the matching entity table on the
 * node ID and keeps nodes whose UI_ID is the full name of a business type. The joined rows are
 * materialized with ToList and then filtered in memory to nodes the current user may read. Control
 * point, access area and alarm point group queries are cached in fields and built only on the
 * first call. Time zones are refreshed from the database and rebuilt on every call.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using TelmeVan.AccessUI.Controls;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Common.Enumerator;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Premisys.Dgp;
using TelmeVan.BusinessObject._3000;
using TelmeVan.BusinessObject.Dgp;
using TelmeVan.BusinessObject._2000;
using TelmeVan.BusinessObject._3000.DigitalVideoRecorder;
using TelmeVan.AccessUI.Controls.DigitalVideoRecorder;
using TelmeVan.Premisys.DigitalVideoRecorder;
using TelmeVan.BusinessObject;
using TelmeVan.AccessUI.Enumerators;
using TelmeVan.AccessUI.Objects.DigitalVideoRecorder;
using TelmeVan.AccessUI.Configs;
using TelmeVan.AccessUI.Buses;
using TelmeVan.Common.Security;
using TriggerAction = TelmeVan.AccessUI.Objects.Global.TriggerAction;

namespace TelmeVan.AccessUI.Wizards
{
	/// <summary>
	/// Interaction logic for ActionWizardPageFunction.xaml
	/// </summary>
	public partial class ActionWizardPageFunction : PageFunction<TriggerAction>
	{
        /// <summary>
        /// Loads the control point nodes.
        /// </summary>
        /// <returns>
        /// The control point nodes.
        /// </returns>
        private IQueryable<Node> LoadControlPoints()
        {
            // Only the first call builds the query; later calls return the cached sequence in the
            // field.
            if (_queryControlPoint == null)
            {
                _queryControlPoint =
                    from nodes in _context.Nodes
                    join controlPoints in _context.ControlPoints
                      on nodes.Node_ID equals controlPoints.ControlPoint_ID
                    where nodes.UI_ID == typeof(ControlPoint).ToString()
                    select nodes;

                // Adds global control point groups, which must match on both group ID and
                // namespace. Union also drops any node that appears in both sets.
                _queryControlPoint = _queryControlPoint.Union(
                    from nodeGroup in _context.Nodes
                    join controlGroups in _context.GlobalGroups
                      on nodeGroup.Node_ID equals controlGroups.GlobalGroup_ID
                    where nodeGroup.UI_ID == typeof(ControlPointGlobal).ToString() && nodeGroup.NameSpace_ID == controlGroups.NameSpace_ID

                    select nodeGroup
                    );
                // ToList runs the SQL once, because the permission check cannot be translated to
                // SQL. The Where over the list is deferred, so permissions are checked again each
                // time the result is enumerated.
                _queryControlPoint = _queryControlPoint.ToList().AsQueryable().Where(nodeCurrent => GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Read));
            }
            return _queryControlPoint;

        }

        /// <summary>
        /// Loads the time zones.
        /// </summary>
        /// <returns>the list of time zones.</returns>
        private IQueryable<Node> LoadTimeZones()
        {
            IQueryable<Node> timeZoneNodes = from timeZones in _context.TimeZones
                                     join nodes in _context.Nodes
                                     on timeZones.TimeZone_ID equals nodes.Node_ID
                                     where nodes.UI_ID == typeof(TimeZone).ToString()
                                     select nodes;
            
            // Enumerating the query here reloads those node entities, overwriting any in-memory
            // values, so edits made elsewhere show up even though the context is shared.
            _context.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, timeZoneNodes);
            // Same in-memory read-permission filter as the other loaders, applied after the
            // refresh so it sees current rows.
            timeZoneNodes = timeZoneNodes.ToList().AsQueryable().Where(nodeCurrent => GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Read));
            // Unlike the other fields, this one is replaced on every call.
            _queryTimeZone = timeZoneNodes;
            
            return _queryTimeZone;
        }

        /// <summary>
        /// Loads the Access Area nodes.
        /// </summary>
        /// <returns>the list of Access Areas.</returns>
        private IQueryable<Node> LoadAccessAreas()
        {
            if (_queryAccessArea == null)
            {
                // Joins access areas to their nodes on the shared ID.
                _queryAccessArea =
                    from accessAreas in _context.AccessAreas
                    join nodes in _context.Nodes
                      on accessAreas.AccessArea_ID equals nodes.Node_ID
                    where nodes.UI_ID == typeof(AccessArea).ToString()
                    select nodes;
                // ToList runs the SQL before the permission filter, which is evaluated lazily on
                // enumeration.
                _queryAccessArea = _queryAccessArea.ToList().AsQueryable().Where(nodeCurrent => GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Read));
            }
            return _queryAccessArea;
        }

        /// <summary>
        /// Loads the alarm point group nodes.
        /// </summary>
        /// <returns>the list of alarm point group nodes.</returns>
        private IQueryable<Node> LoadAlarmPointGroups()
        {
            if (_queryAlarmPointGroup == null)
            {
                // The namespace check stops a group from matching a node that has the same ID in a
                // different namespace.
                _queryAlarmPointGroup = from nodeGroup in _context.Nodes
                                        join alarmPointGroups in _context.GlobalGroups
                                          on nodeGroup.Node_ID equals alarmPointGroups.GlobalGroup_ID
                                        where nodeGroup.UI_ID == typeof(AlarmPointGroup).ToString() && nodeGroup.NameSpace_ID == alarmPointGroups.NameSpace_ID
                                        select nodeGroup;
                // ToList runs the SQL before the permission filter, which is evaluated lazily on
                // enumeration.
                _queryAlarmPointGroup = _queryAlarmPointGroup.ToList().AsQueryable().Where(nodeCurrent => GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.Read));
            }
            return _queryAlarmPointGroup;
        }


	}
}
