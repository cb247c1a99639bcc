using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using System.Linq;
using TelmeVan;
using TelmeVan.AccessUI.Wpf.Controls;
using TelmeVan.Premisys;
using TelmeVan.Access.Common;
using System.Xml.Linq;
using System.Windows.Documents;
using System.ComponentModel;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.Access.Common.DownloadStatus;
using System.Linq.Expressions;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common.Security;
using TelmeVan.AccessUI.Wpf;
using TriggerAction = TelmeVan.AccessUI.Objects.Global.TriggerAction;
using TriggerActionCollection = TelmeVan.AccessUI.Collections.Global.TriggerActionCollection;

namespace TelmeVan.AccessUI.Wizards
{
    /// <summary>
    /// Wizard for creating/editing ActionGroups.
    /// </summary>
    [Localizable(false)]
    public partial class ActionGroupWizardPageFunction : PageFunction<TriggerActionGroup>
    {
        #region Private Attributes
        /// <summary>
        /// ImageList with the images for the Actions.
        /// </summary>
        private global::System.Windows.Forms.ImageList _imageList;

        /// <summary>
        /// Flag for whether or not the data is new.
        /// </summary>
        private bool _isNew;

        /// <summary>
        /// Flag for whether or not the initial loading of data is complete.
        /// </summary>
        private bool _initialLoadComplete;

        /// <summary>
        /// List of positions that the breadcrumb control will be displaying.
        /// </summary>
        private TriggerStartingPosition _breadcrumbPositions = TriggerStartingPosition.ActionGroup;

        /// <summary>
        /// List of all of the actions as ActionListItems.
        /// </summary>
        private List<ActionListItem> _allActions = new List<ActionListItem>();

        /// <summary>
        /// Action that is new to this ActionGroup.
        /// </summary>
        private TriggerAction _newAction;

        /// <summary>
        /// ActionGroup this ActionGroupWizardPageFunction is working with.
        /// </summary>
        private TriggerActionGroup _actionGroup;

        /// <summary>
        /// NavigationService of this PageFunction.
        /// </summary>
        private NavigationService _navigationService;

        /// <summary>
        /// Collection of global triggers.
        /// </summary>
        private GlobalTriggerCollection _globalTriggerCollection;

        /// <summary>
        /// List of actions that are already in the action group/ a list of sequence ordered actions
        /// </summary>
        private List<ActionListItem> _allIncludedActions = new List<ActionListItem>();

        /// <summary>
        /// Datacontext used to get information needed.
        /// </summary>
        private PremisysDataContext _context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);

        /// <summary>
        /// List of all of the controller nodes.
        /// </summary>
        private List<Node> _allControllerNodes = new List<Node>();

        /// <summary>
        /// Reference to the last action that had to be edited.
        /// </summary>
        private ActionListItem _currentEditingItem;

        /// <summary>
        /// GridViewColumnHeader to keep track of the last/current sorted column (for sorting).
        /// </summary>
        private GridViewColumnHeader _lastSortHeader;

        /// <summary>
        /// Direction of the last sort.
        /// </summary>
        private ListSortDirection _lastSortDirection;

        /// <summary>
        /// The window hosting this page
        /// </summary>
        private Window _hostingWindow;
        #endregion Private Attributes

        #region Constructors
        /// <summary>
        /// Overloaded Constructor for the PageFunction.
        /// </summary>
        /// <param name="imageList">The global image list.</param>
        public ActionGroupWizardPageFunction(System.Windows.Forms.ImageList imageList)
        {
            InitializeComponent();
            this._imageList = imageList;
        }

        /// <summary>
        /// Overloaded Constructor for the PageFunction.
        /// </summary>
        /// <param name="globalTriggerCollection">The collection of global triggers.</param>
        /// <param name="actionGroup">The ActionGroup that is going to be edited.</param>
        /// <param name="imageList">The global image list.</param>
        /// <param name="isNew">Flag for whether or not the data is new.</param>
        public ActionGroupWizardPageFunction(GlobalTriggerCollection globalTriggerCollection, TriggerActionGroup actionGroup, System.Windows.Forms.ImageList imageList, bool isNew)
            : this (globalTriggerCollection, actionGroup, TriggerStartingPosition.ActionGroup, imageList, isNew)
        {
        }

        /// <summary>
        /// Overloaded Constructor for the PageFunction.
        /// </summary>
        /// <param name="globalTriggerCollection">The collection of global triggers.</param>
        /// <param name="actionGroup">The ActionGroup that is going to be edited.</param>
        /// <param name="positions">The current stack of the objects that were selected before the outside window got opened.</param>
        /// <param name="imageList">The global image list.</param>
        /// <param name="isNew">Flag for whether or not the data is new.</param>
        public ActionGroupWizardPageFunction(GlobalTriggerCollection globalTriggerCollection, TriggerActionGroup actionGroup, TriggerStartingPosition positions, 
            System.Windows.Forms.ImageList imageList, bool isNew)
            : this(imageList)
        {
            // When the group arrives without a Link, find its link node among the global
            // ActionGroups children by Node_ID. Create the access object on demand, and edit that
            // object instead of the one passed in. If nothing matches, the passed-in group is used
            // as is.
            if (actionGroup.Link == null)
            {
                foreach (LinkNode currentNode in globalTriggerCollection.ActionGroups.Link.Children)
                {
                    if (currentNode.Id == actionGroup.Node_ID)
                    {
                        if (currentNode.AccessObjectLink == null)
                        {
                            currentNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(currentNode);
                        }
                        actionGroup = (TriggerActionGroup)currentNode.AccessObjectLink;
                        break;
                    }
                }
            }

            this._globalTriggerCollection = globalTriggerCollection;
            this._actionGroup = actionGroup;
            // Start from a fresh change result, so that only changes made in this wizard and its
            // nested action wizards are merged into it.
            this._actionGroup.ChangeResult = new DownloadChangeResult();
            this._isNew = isNew;

            // The positions are flags, so the caller's stack is added to ActionGroup rather than
            // replacing it.
            this._breadcrumbPositions |= positions;
            this._imageList = imageList;

            // Finish is hidden only when editing an existing group without the EditHardware role.
            // New groups always keep it visible.
            if (!this._isNew && !Thread.CurrentPrincipal.IsInRole(RoleName.EditHardware))
            {
                this._buttonFinish.Visibility = Visibility.Hidden;
            }

            // Disable the Save/Finish button if the user does not have correct permissions.
            if (!GroupSecurity.UserHasObjectPermission(_actionGroup.MapGroupIdToSecurity, AccessPermissionType.Write))
            {
                // This is a separate check from the role check: the button can stay visible but
                // disabled when object-level write permission is missing.
                this._buttonFinish.IsEnabled = false;
            }
        }
        #endregion Constructors

        #region Helper Methods
        /// <summary>
        /// Determines if the data is valid to save.
        /// </summary>
        /// <returns>Whether or not the data is valid to save.</returns>
        private bool IsValid()
        {
            bool returnValue = true;

            // Whitespace-only names count as empty, matching the trimmed name stored on save.
            if (string.IsNullOrEmpty(_textBoxName.Text.Trim()))
            {
                returnValue = false;
                MessageBox.Show(ResUI.Please_enter_a_name_before_continuing_, ResUI.Validation_Error, MessageBoxButton.OK,
                    MessageBoxImage.Error);
            }
            else
            {
                // The group needs at least one action that is either in a plugin namespace
                // (Namespace_ID at or above Plugin) or is a built-in type other than Delay. An
                // empty list, or one made only of Delay actions, fails.
                bool isValid = false;
                foreach (ActionListItem item in this._allIncludedActions)
                {
                    if ((item.DatabaseAction.Namespace_ID != null && 
                        (int)(Namespace.Plugin) <= item.DatabaseAction.Namespace_ID) || 
                        (!item.DatabaseActionType.IsPlugin && item.DatabaseActionType.Id != (int)ActionNodeType.Delay))
                    {
                        isValid = true;
                        break;
                    }
                }

                if(!isValid)
                {
                    returnValue = false;
                    MessageBox.Show(ResUI.An_Action_Group_must_consist_of_at_least_one_Action_and_cannot_contain_only_Delay_Actions_,
                        ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Error);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Determines if the ActionGroup requires host communication.
        /// </summary>
        /// <returns>Whether or not host communication is required.</returns>
        private bool DetermineIfRequiresHostCommunication()
        {
            // This uses the same filter as IsValid, so Delay actions and non-namespaced plugin
            // types never count toward host communication or controller spread.
            List<ActionListItem> validActions = new List<ActionListItem>();
            foreach (ActionListItem item in this._allIncludedActions)
            {
                if (item.DatabaseAction.Namespace_ID != null && (int)(Namespace.Plugin) <= item.DatabaseAction.Namespace_ID)
                {
                    validActions.Add(item);
                }
                else if (!item.DatabaseActionType.IsPlugin && item.DatabaseActionType.Id != (int)ActionNodeType.Delay)
                {
                    validActions.Add(item);
                }
            }

            bool requiresHostCommunication = false;
            // Collect distinct controller ids. -1 means no controller and is ignored. A second
            // distinct id means the actions span controllers; for example, ids 3, 3, 5 give the
            // list [3, 5] and require host communication.
            List<short> controllers = new List<short>();
            foreach (ActionListItem item in validActions)
            {
                // Actions are loaded lazily from the database id the first time they are needed,
                // and then cached on the item.
                if (item.Action == null)
                {
                    item.Action = new TriggerAction(item.DatabaseAction.GlobalAction_ID);
                }

                // One action that needs host communication settles the result, so the loop stops
                // early.
                if (item.Action.IsHostCommunicationRequired)
                {
                    requiresHostCommunication = true;
                    break;
                }
                else if (item.ControllerId != -1 && !controllers.Contains(item.ControllerId))
                {
                    controllers.Add(item.ControllerId);
                    if (controllers.Count > 1)
                    {
                        requiresHostCommunication = true;
                        break;
                    }
                }
            }

            bool returnValue;
            // Besides returning the result, this shows or hides the footer label. Callers read
            // that label's visibility as the cached result.
            if (requiresHostCommunication == true)
            {
                this._labelRequiresHostCommunication.Visibility = Visibility.Visible;
                returnValue = true;
            }
            else
            {
                this._labelRequiresHostCommunication.Visibility = Visibility.Hidden;
                returnValue = false;
            }

            return returnValue;
        }

        /// <summary>
        /// Sorts a GridView.
        /// </summary>
        /// <param name="listView">GridView to be sorted.</param>
        /// <param name="propertyName">The name of the property to sort with.</param>
        /// <param name="sortDirection">The direction to sort in.</param>
        private static void Sort(ListView listView, [Localizable(false)] string propertyName, ListSortDirection sortDirection)
        {
            // This overload replaces any existing sort.
            listView.Items.SortDescriptions.Clear();
            listView.Items.SortDescriptions.Add(new SortDescription(propertyName, sortDirection));
            listView.Items.Refresh();
        }

        /// <summary>
        /// Sorts a GridView.
        /// </summary>
        /// <param name="listView">GridView to be sorted.</param>
        /// <param name="sortDescriptions">The SortDescriptions that need to be sorted.</param>
        private static void Sort(ListView listView, SortDescription[] sortDescriptions)
        {
            // This overload appends to the existing sort descriptions, so callers clear them first
            // to avoid stacking duplicates.
            foreach (SortDescription description in sortDescriptions)
            {
                listView.Items.SortDescriptions.Add(description);
            }
            listView.Items.Refresh();
        }
        #endregion Helper Methods

        #region Events
        /// <summary>
        /// Creates a new action and starts the second wizard.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonCreateAction_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // AddChild can throw AddChildLimitExceededException, which is handled below. The
                // action exists in the collection before the permission check.
                this._newAction = (TriggerAction)this._globalTriggerCollection.Actions.AddChild();
                // If the user has the correct permissions to add an action.
                if (GroupSecurity.UserHasObjectPermission(_newAction.MapGroupIdToSecurity, AccessPermissionType.Write))
                {
                    ActionWizardPageFunction newPageFunction =
                        new ActionWizardPageFunction(this._globalTriggerCollection, this._newAction, this._breadcrumbPositions, this._imageList, true);

                    // The nested wizard reports back through Return; a null result means it was
                    // cancelled.
                    newPageFunction.Return += new ReturnEventHandler<TriggerAction>(NewActionWizard_Return);

                    _navigationService.Navigate(newPageFunction);
                }
                else
                {
                    // Deletes the created action if the user does not have correct permissions.
                    this._newAction.Delete();
                    // The action was deleted above, before this message, so no orphan action is
                    // left behind when access is denied.
                    MessageBox.Show(ResUI.Add_access_is_denied, ResUI.Access_Is_Denied, MessageBoxButton.OK, MessageBoxImage.Warning);
                }
            }
            catch (TelmeVan.Data.AddChildLimitExceededException limitException)
            {
                MessageBox.Show(limitException.Message, AccessUI.Properties.Resources.LimitExceeded, MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        /// <summary>
        /// Callback that happens after the second wizard has completed.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        [Localizable(false)]
        private void NewActionWizard_Return(object sender, ReturnEventArgs<TriggerAction> e)
        {
            if (e != null && e.Result != null)
            {
                TriggerAction newAction = e.Result;
                // Changes made in the nested action wizard are merged into this group's result, so
                // they are downloaded together.
                this._actionGroup.ChangeResult.MergeChangeResult(newAction.ChangeResult);

                short controllerId = -1;
                // Delay actions are not tied to a controller, so they keep -1 and "N/A".
                string controllerName = "N/A";
                if (newAction.ActionType != (int)ActionNodeType.Delay)
                {
                    GlobalTriggerHelper.GetControllerIdAndName(this._context, this._allControllerNodes, newAction.ControllerId,
                        out controllerId, out controllerName);
                }

                // Only the first sort description of the left list is remembered and restored
                // after the insert.
                bool hasSorting = false;
                SortDescription sortDescription = new SortDescription();
                if (_listViewActions.Items.SortDescriptions.Count > 0)
                {
                    sortDescription = _listViewActions.Items.SortDescriptions[0];
                    hasSorting = true;
                }

                this._listViewActions.Items.SortDescriptions.Clear();
                this._listViewSortedActions.Items.SortDescriptions.Clear();

                _allActions.Add(new ActionListItem(_context, false, controllerId, controllerName, -1, newAction));
                this._listViewActions.Items.Refresh();

                // The new action goes to the end of the sequence. With 3 included actions numbered
                // 0 to 2, it gets 3.
                short newSequenceNumber = (short)_allIncludedActions.Count();
                _allIncludedActions.Add(new ActionListItem(_context, true, controllerId, controllerName, newSequenceNumber, newAction));
                this._listViewSortedActions.Items.Refresh();

                // Adding an action can only turn host communication on, so no recompute is needed
                // once the label is already visible.
                if (this._labelRequiresHostCommunication.Visibility != Visibility.Visible)
                {
                    this.DetermineIfRequiresHostCommunication();
                }

                if (hasSorting)
                {
                    Sort(this._listViewActions, new SortDescription[] { sortDescription });
                }
                // The right list is always shown in SequenceNumber order, which the move buttons
                // depend on.
                Sort(this._listViewSortedActions, "SequenceNumber", ListSortDirection.Ascending);
            }
            else
            {
                // When the wizard is cancelled, the action created by Create Action is removed
                // from the collection and deleted.
                this._globalTriggerCollection.Actions.Remove(this._newAction);
                this._newAction.Delete();
            }
        }

        /// <summary>
        /// Saves the ActionGroup.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonFinish_Click(object sender, RoutedEventArgs e)
        {
            if (this.IsValid())
            {
                this._actionGroup.Name = this._textBoxName.Text.Trim();
                this._actionGroup.Description = this._textBoxDescription.Text.Trim();

                // SortedActions is rebuilt from scratch and keyed by SequenceNumber, so sequence
                // numbers must be unique among the included actions.
                this._actionGroup.SortedActions.Clear();

                List<short> controllers = new List<short>();
                bool requiresHostCommunication = false;
                foreach (ActionListItem item in _allIncludedActions)
                {
                    if (item.Action == null)
                    {
                        item.Action = new TriggerAction(item.DatabaseAction.GlobalAction_ID);
                    }
                    this._actionGroup.SortedActions.Add(item.SequenceNumber, item.Action);

                    // Delay actions never add a controller or require host communication here.
                    if (item.Action.ActionType != (int)ActionNodeType.Delay)
                    {
                        // If host communication has not already been found to be required.
                        if (!requiresHostCommunication)
                        {
                            requiresHostCommunication = item.Action.IsHostCommunicationRequired;

                            if (!requiresHostCommunication)
                            {
                                // For actions with automatic controller selection, only a single
                                // resolved controller is counted. With zero or several, nothing is
                                // added.
                                if (item.Action.IsControllerSelectionAutomatic != null)
                                {
                                    if (item.Action.Controllers != null && item.Action.Controllers.Count == 1 &&
                                        !controllers.Contains(item.Action.Controllers[0]))
                                    {
                                        controllers.Add(item.Action.Controllers[0]);
                                    }
                                }
                                else if(!controllers.Contains(item.ControllerId))
                                {
                                    controllers.Add(item.ControllerId);
                                }
                            }
                        }
                    }
                }

                // More than one distinct controller makes the group cross-controller. For example,
                // [2, 7] becomes true.
                if (!requiresHostCommunication && controllers.Count > 1)
                {
                    requiresHostCommunication = true;
                }

                this._actionGroup.IsCrossController = requiresHostCommunication;

                if (this._actionGroup.IsCrossController)
                {
                    // A cross-controller group has no single owning controller, so -1 is used.
                    // With no controllers at all, ControllerId keeps its previous value.
                    this._actionGroup.ControllerId = -1;
                }
                else if (controllers.Count > 0)
                {
                    this._actionGroup.ControllerId = controllers[0];
                }

                // This recomputes with the item-level rule and refreshes the label. Its result
                // decides whether the confirmation prompt is shown.
                if (this.DetermineIfRequiresHostCommunication())
                {
                    // Check that the user has the cross controller action group confirmation checked.
                    UserPreferencesManager preferences = UserPreferencesManager.Instance();
                    if (preferences.HasCrossControllerActionGroupsConfirmation)
                    {
                        // Ask the user for cross controller confirmation.
                        ConfirmCrossControllerDialogWindow confirmationWindow =
                            new ConfirmCrossControllerDialogWindow(ConfirmCrossControllerDialogWindow.CrossControllerConfirmationType.ActionGroups);
                        bool? result = confirmationWindow.ShowDialog();

                        // Don't save if the user cancelled.
                        if (result != true)
                        {
                            // Returning here skips Update and OnReturn. The name, description and
                            // SortedActions assigned above stay on the in-memory group.
                            return;
                        }
                    }
                }

                ///Role: Saves the permissions before saving the ActionGroup.
                if (this._tabPermissions.Visibility == Visibility.Visible)
                {
                    // Permissions are written before the group itself, and only when the
                    // Permissions tab is shown.
                    this._permissionsControl.SaveSecurity();
                }

                this._actionGroup.Update();

                // Unsubscribe before returning, so the closing handler cannot fire a second
                // OnReturn for this page.
                _hostingWindow.Closing -= _hostingWindow_Closing;

                this.OnReturn(new ReturnEventArgs<TriggerActionGroup>(_actionGroup));
            }
        }

        /// <summary>
        /// Cancels the changes and closes the window.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            _hostingWindow.Closing -= _hostingWindow_Closing;
            this.OnReturn(null);
        }
        
        /// <summary>
        /// Handles the window closing event.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _hostingWindow_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Closing the window is turned into a cancel of this page. The page returns null
            // instead, and the host decides what happens next.
            e.Cancel = true;
            
            _hostingWindow.Closing -= _hostingWindow_Closing;
            this.OnReturn(null);
        }
        #endregion Events

        #region GridView Sorting
        /// <summary>
        /// Sorts the columns of each GridView after the user has clicked on a column.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void GridViewColumnHeader_Click(object sender, RoutedEventArgs e)
        {
            // Only header clicks trigger sorting. Clicks routed from other elements are ignored.
            if (e.OriginalSource is GridViewColumnHeader && ((GridViewColumnHeader)e.OriginalSource).Content != null)
            {
                ListSortDirection sortDirection = ListSortDirection.Ascending;

                GridViewColumnHeader column = (GridViewColumnHeader)e.OriginalSource;
                ///Role: Checks to see if the new column clicked is the same as the previously sorted column.
                if (column == this._lastSortHeader)
                {
                    ///Role: If they are the same, determines sorting direction.
                    if (this._lastSortDirection == ListSortDirection.Ascending)
                    {
                        sortDirection = ListSortDirection.Descending;
                    }
                    else
                    {
                        sortDirection = ListSortDirection.Ascending;
                    }
                }

                string sortProperty = string.Empty;
                // Headers are matched by their localized resource text, which maps to the bound
                // property path. A header with other text leaves the sort unchanged.
                if (column.Content.ToString() == AccessUI.Properties.Resources.ActionType)
                {
                    sortProperty = "DatabaseActionType.TypeName";
                }
                else if (column.Content.ToString() == AccessUI.Properties.Resources.Name)
                {
                    sortProperty = "DatabaseNode.Name";
                }
                else if (column.Content.ToString() == AccessUI.Properties.Resources.Controller)
                {
                    sortProperty = "Controller";
                }

                ///Role: Sorts the ListView.
                if (sortProperty != string.Empty)
                {
                    // Header sorting is wired only to the left list. The right list stays ordered
                    // by SequenceNumber.
                    Sort(_listViewActions, sortProperty, sortDirection);

                    if (sortDirection == ListSortDirection.Ascending)
                    {
                        column.Column.HeaderTemplate = this._listViewActions.Resources["HeaderTemplateArrowUp"] as DataTemplate;
                    }
                    else
                    {
                        column.Column.HeaderTemplate = this._listViewActions.Resources["HeaderTemplateArrowDown"] as DataTemplate;
                    }

                    // Only the current sort column shows an arrow, so the previous header's
                    // template is removed.
                    if (_lastSortHeader != null && _lastSortHeader != column)
                    {
                        _lastSortHeader.Column.HeaderTemplate = null;
                    }

                    this._lastSortHeader = column;
                    this._lastSortDirection = sortDirection;
                }
            }
        }
        #endregion GridView Sorting

        #region GridView Change
        /// <summary>
        /// Adds the selected actions from the left GridView to the right GridView
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonAddSelected_Click(object sender, RoutedEventArgs e)
        {
            // Ensure the addition of the new actions doesn't exceed the max limit.
            if (_allIncludedActions.Count + this._listViewActions.SelectedItems.Count > LinkNodeManager.MaxActions)
            {
                MessageBox.Show(string.Format(AccessUI.Properties.Resources.ExceedNumberOfActions, LinkNodeManager.MaxActions),
                    AccessUI.Properties.Resources.LimitExceeded, MessageBoxButton.OK, MessageBoxImage.Error);
                return;
            }

            ///Role: Clears the SortDescriptions in the right ListView first so sorting can be done correctly.
                this._listViewSortedActions.Items.SortDescriptions.Clear();
                foreach (ActionListItem item in this._listViewActions.SelectedItems)
                {
                    // Each selected row is copied as a new included item, numbered after the
                    // current last one. Its Action is left to be loaded lazily.
                    ActionListItem newItem = new ActionListItem(true, item.ControllerId, item.Controller, (short)this._allIncludedActions.Count,
                        item.DatabaseAction, item.DatabaseNode, item.DatabaseActionType);
                    _allIncludedActions.Add(newItem);
                }

                // Adding can only turn host communication on, so the check is skipped if the label
                // is already visible.
                if (this._labelRequiresHostCommunication.Visibility != Visibility.Visible)
                {
                    this.DetermineIfRequiresHostCommunication();
                }

                Sort(this._listViewSortedActions, "SequenceNumber", ListSortDirection.Ascending);
        }

        /// <summary>
        /// Removes the selected actions from the right GridView.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonRemoveSelected_Click(object sender, RoutedEventArgs e)
        {
            ///Role: Clears the SortDescriptions in the right ListView first so sorting can be done correctly.
            _listViewSortedActions.Items.SortDescriptions.Clear();

            // All selected items are removed first, then the rest are renumbered 0..n-1 in their
            // old order. For example, 0,1,2,3 with 1 removed becomes 0,1,2.
            List<ActionListItem> removedItems = _allIncludedActions.FindAll(action =>
            {
                return _listViewSortedActions.SelectedItems.Contains(action);
            });
            removedItems.ForEach(action =>
            {
                _allIncludedActions.Remove(action);
            });

            List<ActionListItem> updatedItems = _allIncludedActions.OrderBy(actionGroupItem => actionGroupItem.SequenceNumber).ToList();
            for (short i = 0; i < updatedItems.Count; i++)
            {
                updatedItems[i].SequenceNumber = i;
            }

            // Removing can only turn host communication off, so the check is skipped if the label
            // is already hidden.
            if (_labelRequiresHostCommunication.Visibility != Visibility.Hidden)
            {
                this.DetermineIfRequiresHostCommunication();
            }

            Sort(this._listViewSortedActions, "SequenceNumber", ListSortDirection.Ascending);
        }

        /// <summary>
        /// Moves the selected action up one position and resorts.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonMoveUp_Click(object sender, RoutedEventArgs e)
        {
            #region Arguments
            if (this._listViewSortedActions.SelectedItem != null)
            {
                #endregion Arguments

                ActionListItem currentItem = (ActionListItem)this._listViewSortedActions.SelectedItem;

                // View index and SequenceNumber line up because the right list is kept sorted by
                // SequenceNumber. Moving swaps the numbers of neighbours; for example, items at 2
                // and 3 become 3 and 2.
                int index = this._listViewSortedActions.Items.IndexOf(currentItem);

                if (index > 0)
                {
                    ActionListItem tempItem = (ActionListItem)this._listViewSortedActions.Items.GetItemAt(index - 1);

                    tempItem.SequenceNumber += 1;
                    currentItem.SequenceNumber -= 1;

                    Sort(this._listViewSortedActions, "SequenceNumber", ListSortDirection.Ascending);
                }
            }
        }

        /// <summary>
        ///  Moves the selected action down one position and resorts.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonMoveDown_Click(object sender, RoutedEventArgs e)
        {
            #region Arguments
            if (this._listViewSortedActions.SelectedItem != null)
            {
                #endregion Arguments

                ActionListItem currentItem = (ActionListItem)this._listViewSortedActions.SelectedItem;

                int index = this._listViewSortedActions.Items.IndexOf(currentItem);

                // The last item cannot move down, and the count stays unchanged.
                if (index < this._listViewSortedActions.Items.Count - 1)
                {
                    ActionListItem tempItem = (ActionListItem)this._listViewSortedActions.Items.GetItemAt(index + 1);

                    tempItem.SequenceNumber -= 1;
                    currentItem.SequenceNumber += 1;

                    Sort(this._listViewSortedActions, "SequenceNumber", ListSortDirection.Ascending);
                }
            }
        }

        /// <summary>
        /// Moves the selected action to the bottom of the list and resorts.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonMoveBottom_Click(object sender, RoutedEventArgs e)
        {
            #region Arguments
            if (this._listViewSortedActions.SelectedItem != null)
            {
                #endregion Arguments

                ActionListItem currentItem = (ActionListItem)this._listViewSortedActions.SelectedItem;

                int index = this._listViewSortedActions.Items.IndexOf(currentItem);

                ///Role: Moves the ActionListItem to the bottom of the list.
                if (index < this._listViewSortedActions.Items.Count - 1)
                {
                    // Each step shifts one following item up by one. For example, moving index 1
                    // of 4 gives it +2, and the items at 2 and 3 each get -1.
                    for (int i = index; i < this._listViewSortedActions.Items.Count - 1; i++)
                    {
                        ActionListItem tempItem = (ActionListItem)this._listViewSortedActions.Items.GetItemAt(i + 1);
                        tempItem.SequenceNumber -= 1;
                        currentItem.SequenceNumber += 1;
                    }

                    Sort(this._listViewSortedActions, "SequenceNumber", ListSortDirection.Ascending);
                }
            }
        }

        /// <summary>
        /// Moves the selected action to the top of the list and resorts.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _buttonMoveTop_Click(object sender, RoutedEventArgs e)
        {
            #region Arguments
            if (this._listViewSortedActions.SelectedItem != null)
            {
                #endregion Arguments

                ActionListItem currentItem = (ActionListItem)this._listViewSortedActions.SelectedItem;

                int index = this._listViewSortedActions.Items.IndexOf(currentItem);

                ///Role: Moves the ActionListItem to the top of the list.
                if (index > 0)
                {
                    // Each step pushes one preceding item down by one. For example, moving index 3
                    // gives the items at 0 to 2 each +1, and the moved item becomes 0.
                    for (int i = index; i > 0; i--)
                    {
                        ActionListItem tempItem = (ActionListItem)this._listViewSortedActions.Items.GetItemAt(i - 1);
                        tempItem.SequenceNumber += 1;
                        currentItem.SequenceNumber -= 1;
                    }

                    Sort(this._listViewSortedActions, "SequenceNumber", ListSortDirection.Ascending);
                }
            }
        }
        #endregion GridView Change

        #region Search Control
        /// <summary>
        /// Handles the event of the search control losing focus.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _searchControl_SearchLostFocus(object sender, RoutedEventArgs e)
        {
            // Leaving the search box clears the filter, whatever text remains in it.
            _listViewActions.Items.Filter = null;
            _listViewActions.Items.Refresh();
        }

        /// <summary>
        /// Handles the event of the search control text changing.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _searchControl_SearchTextChanged(object sender, TextChangedEventArgs e)
        {
            if (this._searchControl.ControlText.Length == 0)
            {
                this._listViewActions.Items.Filter = null;
            }
            else
            {
                // Matching is case-insensitive, done by upper-casing both sides. It checks the
                // controller, the node name, or the action type name when a type is present.
                string filterString = this._searchControl.ControlText.ToUpper();
                this._listViewActions.Items.Filter = (item) =>
                {
                    ActionListItem triggerItem = (ActionListItem)item;
                    bool isInFilter = false;
                    if (triggerItem.Controller.ToUpper().Contains(filterString) ||
                        triggerItem.DatabaseNode.Name.ToUpper().Contains(filterString))
                    {
                        isInFilter = true;
                    }
                    else if (triggerItem.DatabaseActionType != null && triggerItem.DatabaseActionType.Name.ToUpper().Contains(filterString))
                    {
                        isInFilter = true;
                    }

                    return isInFilter;
                };
            }
            
            this._listViewActions.Items.Refresh();
        }
        #endregion Search Control

        #region Hyperlink
        /// <summary>
        /// Handles clicks on any hyperlinks associated with each row.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void Hyperlink_Click(object sender, RoutedEventArgs e)
        {
            // Both lists use this handler. The row item comes from the hyperlink's DataContext,
            // and it is remembered so the return callback can update that same item.
            this._currentEditingItem = (ActionListItem)((Hyperlink)e.Source).DataContext;

            if (this._currentEditingItem.Action == null)
            {
                this._currentEditingItem.Action = new TriggerAction(this._currentEditingItem.DatabaseAction.GlobalAction_ID);
            }

            // Check if the user has permissions to view the action.
            if (!this._currentEditingItem.Action.UserHasComponentPermission(AccessPermissionType.Read))
            {
                MessageBox.Show(AccessUI.Properties.Resources.ObjectRequiresMissingPermissions, AccessUI.Properties.Resources.PermissionError,
                    MessageBoxButton.OK, MessageBoxImage.Hand);
            }
            else
            {
                ActionWizardPageFunction newPageFunction =
                    new ActionWizardPageFunction(this._globalTriggerCollection, this._currentEditingItem.Action, this._breadcrumbPositions, this._imageList, false);

                newPageFunction.Return += new ReturnEventHandler<TriggerAction>(EditActionWizard_Return);

                _navigationService.Navigate(newPageFunction);
            }
        }

        /// <summary>
        /// Callback that happens after the second (edit) wizard has completed.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void EditActionWizard_Return(object sender, ReturnEventArgs<TriggerAction> e)
        {
            if (e != null && e.Result != null)
            {
                TriggerAction editedAction = e.Result;
                this._actionGroup.ChangeResult.MergeChangeResult(editedAction.ChangeResult);

                // Mirror the edited name, description and timestamp onto the matching node in the
                // actions link tree, so other views show the edit.
                LinkNode triggerActionCollectionLink = LinkNodeManager.GetLinkNodeCollectionFromChildren<TriggerActionCollection>(_globalTriggerCollection.Link);
                if (triggerActionCollectionLink.Children.Count > 0)
                {
                    foreach (LinkNode child in triggerActionCollectionLink.Children)
                    {
                        if (child.Id == editedAction.ActionId)
                        {
                            child.Name = editedAction.Name;
                            child.Description = editedAction.Description;
                            //// To show an updated modified date.
                            child.ModifiedDateTime = editedAction.Modified_TimeStamp;
                            break;
                        }
                    }
                }

                short controllerId = -1;
                string controllerName = "N/A";
                if (editedAction.ActionType != (int)ActionNodeType.Delay)
                {
                    GlobalTriggerHelper.GetControllerIdAndName(this._context, this._allControllerNodes, editedAction.ControllerId,
out controllerId, out controllerName);
                }

                bool hasSorting = false;
                SortDescription sortDescription = new SortDescription();
                if (_listViewActions.Items.SortDescriptions.Count > 0)
                {
                    sortDescription = _listViewActions.Items.SortDescriptions[0];
                    hasSorting = true;
                }

                this._listViewActions.Items.SortDescriptions.Clear();

                // The edited row item is updated in place, and its controller is re-resolved
                // because the edit may have moved the action.
                this._currentEditingItem.Action = editedAction;
                this._currentEditingItem.UpdateInfoFromAction();
                this._currentEditingItem.ControllerId = controllerId;
                this._currentEditingItem.Controller = controllerName;

                if (hasSorting)
                {
                    Sort(this._listViewActions, new SortDescription[] { sortDescription });
                }
                this._listViewActions.Items.Refresh();
                this._listViewSortedActions.Items.Refresh();

                // An edit can switch host communication either on or off, so it is always
                // recomputed here.
                this.DetermineIfRequiresHostCommunication();
            }
        }
        #endregion Hyperlink

        #region DataGrid
        /// <summary>
        /// Handles when the selection changes in the right ListView.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void _listViewSortedActions_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ///Role: Determines if more than one action is selected for the ListView.
            if (((ListView)e.OriginalSource).SelectedItems.Count == 1)
            {
                // The move buttons work on SelectedItem, so they are enabled only when exactly one
                // row is selected.
                this._buttonMoveBottom.IsEnabled = true;
                this._buttonMoveTop.IsEnabled = true;
                this._buttonMoveDown.IsEnabled = true;
                this._buttonMoveUp.IsEnabled = true;
            }
            else
            {
                this._buttonMoveBottom.IsEnabled = false;
                this._buttonMoveTop.IsEnabled = false;
                this._buttonMoveDown.IsEnabled = false;
                this._buttonMoveUp.IsEnabled = false;
            }
        }
        #endregion DataGrid

        #region ListSelection
        /// <summary>
        /// Handles when the user wants to select more actions.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void rbtSelectAction_Click(object sender, RoutedEventArgs e)
        {
            // Both panels share one grid row, so only one is visible at a time.
            gridSelect.Visibility = Visibility.Visible;
            gridOrder.Visibility = Visibility.Hidden;
        }

        /// <summary>
        /// Handles when the user wants to order actions.
        /// </summary>
        /// <param name="sender">Sender of the event.</param>
        /// <param name="e">EventArgs of the event.</param>
        private void rbtOrderAction_Click(object sender, RoutedEventArgs e)
        {
            gridOrder.Visibility = Visibility.Visible;
            gridSelect.Visibility = Visibility.Hidden;
        }
        #endregion ListSelection
    }
}
