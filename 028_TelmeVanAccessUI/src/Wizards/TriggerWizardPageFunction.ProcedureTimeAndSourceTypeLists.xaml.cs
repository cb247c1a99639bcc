/*
 * Builds the choice lists for the trigger wizard's function page: procedure and alarm point group
 * nodes, the time list and the source type list. The node loaders run a query through _context,
 * load the rows, keep only nodes the current user may read and write, and put a synthetic "any"
 * entry first. The combo box loaders bind items by Name and select a value: the first item for a
 * new trigger, the trigger's stored id otherwise. Each loader attaches its SelectionChanged
 * handler only after that initial selection is made.
 */
using TelmeVan.Premisys;
using System;
using System.ComponentModel;
using System.Data.Linq;
using System.Windows;
using System.Windows.Controls;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.Extensions;
using System.Linq;
using System.Linq.Expressions;
using AccessUI;
using TelmeVan.AccessUI.Properties;

namespace TelmeVan.AccessUI.Wizards
{
	public partial class TriggerWizardPageFunction
	{
        private IQueryable<Node> LoadProcedures()
        {
            IQueryable<Node> query;
            
            // With the setting on, system-generated procedure nodes are listed too; otherwise the
            // second query leaves them out.
            if (AppContext.One.Settings.ShowSystemGeneratedNodes)
            {
                query = from procedures in _context.GlobalProcedures
                            join nodes in _context.Nodes on procedures.GlobalProcedure_ID equals nodes.Node_ID
                            where nodes.UI_ID == typeof(TriggerProcedure).ToString()
                            select nodes;
            }
            else
            {
                query = from procedures in _context.GlobalProcedures
                            join nodes in _context.Nodes on procedures.GlobalProcedure_ID equals nodes.Node_ID
                            where (nodes.UI_ID == typeof(TriggerProcedure).ToString()) &&
                                    (nodes.IsSystemGenerated == false)
                            select nodes;
            }
            
            // ToList runs the database query, so the per-node permission check then runs in memory
            // on the loaded rows.
            query = query.ToList().AsQueryable().Where(nodeCurrent => GroupSecurity.UserHasObjectPermission((int)nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.ReadWrite));
            return AppendTheAnyNode(query);
        }

        private IQueryable<Node> LoadAlarmPointGroups()
        {
            IQueryable<Node> query;
            
            query = from nodeGroup in _context.Nodes
                    join alarmPointGroups in _context.GlobalGroups on nodeGroup.Node_ID equals alarmPointGroups.GlobalGroup_ID
                    where (nodeGroup.UI_ID == typeof(AlarmPointGroup).ToString()) &&
                    (nodeGroup.NameSpace_ID == alarmPointGroups.NameSpace_ID)
                    select nodeGroup;

            query = query.ToList().AsQueryable().Where(nodeCurrent => GroupSecurity.UserHasObjectPermission((int)nodeCurrent.Node_ID, nodeCurrent.UI_ID, AccessPermissionType.ReadWrite));
            return AppendTheAnyNode(query);
        }

        /// <summary>
        /// Adds a placeholder node with ids of -1 at index 0, so three loaded nodes give a list of
        /// four with "any" first. The result is wrapped as a queryable over the in-memory list.
        /// </summary>
        private static IQueryable<Node> AppendTheAnyNode(IQueryable<Node> query)
        {
            var converted = query.ToList();
            converted.Insert(0, new Node { Node_ID = -1, NameSpace_ID = -1, Name = Properties.Resources.AnyDisplayName, Description = Properties.Resources.AnyPointDescription });
            return converted.AsQueryable();
        }
        /// <summary>
        /// Same placeholder for groups, with group_id -1 and the time period set to the resource
        /// name.
        /// </summary>
        private static IQueryable<Group> AppendTheAnyNode(IQueryable<Group> query)
        {
            var converted = query.ToList();
            converted.Insert(0,
                new Group
                {
                    group_id = -1,
                    display_name = Properties.Resources.AnyDisplayName,
                    description = Properties.Resources.AnyGroupDescription,
                    time_period = Properties.Resources.TimeZone247Name
                });
            return converted.AsQueryable();
        }

        /// <summary>
        /// When selectedItemName names a loaded time zone, that zone is selected and written to the
        /// trigger. Otherwise a new trigger gets the first item, and an existing one keeps its
        /// stored TimeId.
        /// </summary>
        private void LoadTimeSelections(string selectedItemName)
        {
            _queryTimeZone = LoadTimeZones();
            _comboBoxTimes.ItemsSource = _queryTimeZone;
            _comboBoxTimes.DisplayMemberPath = "Name";
            _comboBoxTimes.SelectedValuePath = "Node_ID";
            _comboBoxTimes.Items.Refresh();

            Node displayedItem = null;
            if (selectedItemName != null)
            {
                // If several zones share the name, the first one in the list wins.
                displayedItem = _queryTimeZone.FirstOrDefault(tz => tz.Name == selectedItemName);
            }

            if (displayedItem != null)
            {
                _comboBoxTimes.SelectedItem = null;
                _comboBoxTimes.SelectedValue = displayedItem.Node_ID;
                // Only this branch changes the trigger's TimeId; the other branches only set what
                // the combo box shows.
                _trigger.TimeId = displayedItem.Node_ID;
            }
            else
            {
                if (_isNew)       // first item in the list if new
                {
                    if (_comboBoxTimes.Items.Count > 0)
                    {
                        _comboBoxTimes.SelectedIndex = 0;
                    }
                }
                else
                {
                    // If the stored id is not among the items, WPF leaves nothing selected.
                    _comboBoxTimes.SelectedValue = _trigger.TimeId;
                }
            }
            // Subscribing only now means the selections made above do not reach OnTimezoneChanged.
            _comboBoxTimes.SelectionChanged += OnTimezoneChanged;
        }
        private void LoadTimeSelections()
        {
            LoadTimeSelections(null);
        }

        private void LoadSourceTypes()
        {
            // Unhooking first keeps the binding and initial selection from firing the handler, and
            // re-running this method still leaves one subscription.
            _comboBoxSourceTypes.SelectionChanged -= _comboBoxSourceTypes_SelectionChanged;
            // Leaves out the Property and Trigger source types and keeps only rows for the current
            // thread culture's adjusted LCID. The query is deferred until the combo box reads it.
            var sourceTypes = _context.TransactionSourceTypes.Where(
                _  => _.SourceType_ID != (int) TransactionSourceType.Property &&
                      _.SourceType_ID != (int) TransactionSourceType.Trigger &&
                      _.Culture == System.Threading.Thread.CurrentThread.CurrentCulture.AdjustedLCID());

            _comboBoxSourceTypes.ItemsSource = sourceTypes;
            _comboBoxSourceTypes.DisplayMemberPath = "Name";
            _comboBoxSourceTypes.SelectedValuePath = "SourceType_ID";
            if (_isNew)
            {
                if (_comboBoxSourceTypes.Items.Count > 0)
                {
                    _comboBoxSourceTypes.SelectedIndex = 0;     // first item in the list
                }
            }
            else
            {
                _comboBoxSourceTypes.SelectedValue = _trigger.SourceTypeId;
            }
            _comboBoxSourceTypes.SelectionChanged += _comboBoxSourceTypes_SelectionChanged;

        }
    }
}
