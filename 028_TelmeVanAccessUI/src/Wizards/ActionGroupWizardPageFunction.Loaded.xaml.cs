/*
 * The page's Loaded handler ties the page to its hosting window and redraws the breadcrumb on
 * every load. On the first load only, it fills the controls from the action group in
 * `_actionGroup`. The left list, `_allActions`, gets every action. The right list,
 * `_allIncludedActions`, gets the group's own actions. `_initialLoadComplete` is set only at the
 * very end, so a later load that finds it true keeps both lists and any edits as they are.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Navigation;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Wpf.Controls;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.Premisys;
using TriggerAction = TelmeVan.AccessUI.Objects.Global.TriggerAction;

namespace TelmeVan.AccessUI.Wizards
{
    public partial class ActionGroupWizardPageFunction : PageFunction<TriggerActionGroup>
    {
        /// <summary>
        /// Hooks the page to its window and, on the first load only, fills the page from the action
        /// group: name, description, permissions, every action on the left and the group's own
        /// actions in their sequence on the right.
        /// </summary>
        private void ActionGroupWizardPageFunction_Loaded(object sender, RoutedEventArgs e)
        {
            _hostingWindow = this.TryFindParent<Window>();
            _hostingWindow.Title = Properties.Resources.Action_Group;
            // Removing before adding keeps exactly one Closing subscription, even though this
            // handler runs again each time the page is loaded.
            _hostingWindow.Closing -= _hostingWindow_Closing;
            _hostingWindow.Closing += _hostingWindow_Closing;

            // The navigation service is looked up on the first load and then kept.
            if (_navigationService == null)
            {
                _navigationService = NavigationService.GetNavigationService(this);
            }

            _breadcrumbControl.Update(_breadcrumbPositions, TriggerStartingPosition.ActionGroup);

            // Everything above this check repeats on every load; everything below it runs once.
            if (_initialLoadComplete)
            {
                return;
            }

            // The role is checked on the current thread's principal, and security is loaded only
            // for a security administrator.
            if (Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
            {
                _tabPermissions.Visibility = Visibility.Visible;
                _permissionsControl.LoadSecurity(_actionGroup);
            }
            else
            {
                _tabPermissions.Visibility = Visibility.Hidden;
            }

            _textBoxName.Text = _actionGroup.Name;
            _textBoxDescription.Text = _actionGroup.Description;

            // Controller nodes are kept in a field because GetControllerIdAndName resolves each
            // action's controller against this list.
            _allControllerNodes = _context.Nodes.Where(node => node.UI_ID == typeof(SCP).ToString()).ToList();

            var groupActions = _context.GlobalActionGroupActions.Where(groupAction => groupAction.GlobalActionGroup_ID == _actionGroup.ActionGroupId).ToList();
            // The system-generated test passes non-generated nodes in every case. Generated nodes
            // pass only when the setting is true: with true, both false and true match; with
            // false, the second test repeats the first.
            var actionsAndNodes = (from actions in _context.GlobalActions
                                   join node in _context.Nodes on actions.GlobalAction_ID equals node.Node_ID
                                   where node.UI_ID == typeof(TriggerAction).FullName &&
                                         (node.IsSystemGenerated == false || node.IsSystemGenerated == AppContext.One.Settings.ShowSystemGeneratedNodes)
                                   select new { Action = actions, Node = node }).ToList();

            foreach (var actionAndNode in actionsAndNodes)
            {
                short controllerId;
                string controller;
                GlobalTriggerHelper.GetControllerIdAndName(_context, _allControllerNodes, actionAndNode.Action.SCP_ID, out controllerId, out controller);
                var actionType = ActionListItem.RetrieveActionTypeWrapper(_context, actionAndNode.Action.Namespace_ID.GetValueOrDefault(-1),
                                                                          actionAndNode.Action.SCPActionType_ID.GetValueOrDefault(-1));

                // Every action goes on the left, marked not included and with sequence -1.
                _allActions.Add(new ActionListItem(false, controllerId, controller, -1, actionAndNode.Action, actionAndNode.Node, actionType));
                // An action linked to the group twice, for example at sequences 2 and 5, becomes
                // two items on the right.
                foreach (var groupAction in groupActions.Where(groupAction => groupAction.GlobalAction_ID == actionAndNode.Action.GlobalAction_ID))
                {
                    _allIncludedActions.Add(new ActionListItem(true, controllerId, controller, Convert.ToInt16(groupAction.SequenceNumber),
                                                               actionAndNode.Action, actionAndNode.Node, actionType));
                }
            }

            _listViewActions.ItemsSource = _allActions;
            _listViewSortedActions.ItemsSource = _allIncludedActions;
            // The right list shows the group's order; for example, sequences 3, 1, 2 display as 1,
            // 2, 3.
            Sort(_listViewSortedActions, "SequenceNumber", ListSortDirection.Ascending);
            rbtSelectAction.IsChecked = true;
            DetermineIfRequiresHostCommunication();

            // The flag is set last, so if an exception is thrown earlier, the next load fills the
            // page again.
            _initialLoadComplete = true;
        }
    }
}
