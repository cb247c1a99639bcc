/*
 * Builds the trigger response page's procedure list and two lookup maps. One map goes from
 * procedure ID to its action-group items. The other goes from action-group ID to its action items
 * in ascending sequence. Nodes are read once into lists, and the maps are built by matching link
 * rows against those lists. The procedure combo box is then bound to the new list. On a reload,
 * the nodes are refreshed from the database before any items are built, so the items carry current
 * names.
 */
using System.Collections.Generic;
using System.Data.Linq;
using System.Linq;
using System.Windows.Navigation;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.Premisys;
using Trigger = TelmeVan.AccessUI.Objects.Global.Trigger;
using TriggerAction = TelmeVan.AccessUI.Objects.Global.TriggerAction;

namespace TelmeVan.AccessUI.Wizards
{
    public partial class TriggerResponseWizardPageFunction : PageFunction<Trigger>
    {
        /// <summary>
        /// Fills the procedure list, each procedure's action groups and each action group's
        /// actions in their sequence. On the first load the trigger's procedure and action group
        /// are selected; a reload reads the rows changed by a nested wizard again and leaves the
        /// selection to the caller.
        /// </summary>
        private void LoadProceduresAndActionGroups(bool reload)
        {
            // The same system-generated rule is used here: non-generated procedures are always
            // listed, and generated ones only when the setting is true.
            var showSystemGenerated = AppContext.One.Settings.ShowSystemGeneratedNodes;
            var procedureNodes = (from procedures in _context.GlobalProcedures
                                  join node in _context.Nodes on procedures.GlobalProcedure_ID equals node.Node_ID
                                  where node.UI_ID == typeof(TriggerProcedure).FullName &&
                                        (node.IsSystemGenerated == false || node.IsSystemGenerated == showSystemGenerated)
                                  select node).ToList();
            // Action-group and action nodes are not filtered by the setting; they serve only as
            // lookup tables for the maps.
            var actionGroupNodes = _context.Nodes.Where(node => node.UI_ID == typeof(TriggerActionGroup).FullName).ToList();
            var actionNodes = _context.Nodes.Where(node => node.UI_ID == typeof(TriggerAction).FullName).ToList();
            if (reload)
            {
                // The DataContext returns the instances it already tracks for rows it has read
                // before. Refresh with OverwriteCurrentValues copies database values into those
                // instances, so a name changed by a nested wizard shows here.
                _context.Refresh(RefreshMode.OverwriteCurrentValues, procedureNodes.Concat(actionGroupNodes).Concat(actionNodes));
            }

            _procedures = procedureNodes.Select(node => new NodeListItem<TriggerProcedure>(node)).ToList();

            // Both maps are created anew on each call, so a reload drops links that have been
            // removed.
            _mapProcedureIdToActionGroups = new Dictionary<short, List<NodeListItem<TriggerActionGroup>>>();
            foreach (var procedureActionGroup in _context.GlobalProcedureActionGroups.ToList())
            {
                // A link row whose action group has no node in the list is skipped, so that group
                // does not appear under its procedure.
                var actionGroupNode = actionGroupNodes.FirstOrDefault(node => node.Node_ID == procedureActionGroup.GlobalActionGroup_ID);
                if (actionGroupNode == null)
                {
                    continue;
                }

                // The first action group found for a procedure creates that procedure's list.
                if (!_mapProcedureIdToActionGroups.ContainsKey(procedureActionGroup.GlobalProcedure_ID))
                {
                    _mapProcedureIdToActionGroups[procedureActionGroup.GlobalProcedure_ID] = new List<NodeListItem<TriggerActionGroup>>();
                }

                // Action groups under a procedure keep the order the link rows were read; they are
                // not sorted.
                _mapProcedureIdToActionGroups[procedureActionGroup.GlobalProcedure_ID].Add(new NodeListItem<TriggerActionGroup>(actionGroupNode));
            }

            _mapActionGroupIdToActions = new Dictionary<short, List<ActionListItem>>();
            var groupActions = (from groupAction in _context.GlobalActionGroupActions
                                join action in _context.GlobalActions on groupAction.GlobalAction_ID equals action.GlobalAction_ID
                                select new { GroupAction = groupAction, Action = action }).ToList();
            // Sorting all link rows once by sequence means each group's list is appended in
            // ascending order; for example, rows for one group with sequences 4 then 2 end up as
            // 2, 4.
            foreach (var groupAction in groupActions.OrderBy(pair => pair.GroupAction.SequenceNumber))
            {
                // If no action node matches, the item is still added, with a null node.
                var actionNode = actionNodes.FirstOrDefault(node => node.Node_ID == groupAction.Action.GlobalAction_ID);
                short controllerId;
                string controller;
                GlobalTriggerHelper.GetControllerIdAndName(_context, _allControllerNodes, groupAction.Action.SCP_ID, out controllerId, out controller);
                var actionType = ActionListItem.RetrieveActionTypeWrapper(_context, groupAction.Action.Namespace_ID.GetValueOrDefault(-1),
                                                                          groupAction.Action.SCPActionType_ID.GetValueOrDefault(-1));

                if (!_mapActionGroupIdToActions.ContainsKey(groupAction.GroupAction.GlobalActionGroup_ID))
                {
                    _mapActionGroupIdToActions[groupAction.GroupAction.GlobalActionGroup_ID] = new List<ActionListItem>();
                }

                // Keys come from the link rows themselves and are not checked against
                // actionGroupNodes.
                _mapActionGroupIdToActions[groupAction.GroupAction.GlobalActionGroup_ID].Add(
                    new ActionListItem(true, controllerId, controller, System.Convert.ToInt16(groupAction.GroupAction.SequenceNumber),
                                       groupAction.Action, actionNode, actionType));
            }

            _comboBoxProcedure.ItemsSource = _procedures;
            _comboBoxProcedure.SelectedValuePath = NodeListItem<TriggerProcedure>.SelectedValuePath;
            _comboBoxProcedure.DisplayMemberPath = NodeListItem<TriggerProcedure>.DisplayMemberPath;

            // SelectedValue is matched against SelectedValuePath, so on the first load it is set
            // only after the procedure combo's paths are assigned.
            if (!reload)
            {
                _comboBoxProcedure.SelectedValue = _trigger.ProcedureId;
                _comboBoxActionGroup.SelectedValue = _trigger.ActionGroupId;
            }
        }
    }
}
