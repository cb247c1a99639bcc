/*
 * Lets the user pick the procedure and action group a trigger responds with, and whether the group
 * is executed, resumed or aborted, as one page of a WPF navigation wizard. On Loaded it hooks the
 * hosting window's Closing event and captures the navigation service. On the first Loaded only, it
 * loads the controller nodes and the procedure and action group lists, and sets the radio buttons
 * from the trigger. Picking a procedure fills the action group combo from a map, and picking a
 * group fills the action list from a second map. The Add, Edit and hyperlink actions open child
 * wizard pages through the same navigation service. Their Return handlers merge changes into the
 * trigger, update link nodes and cross-controller flags, reload the lists and restore the
 * selection. Finish writes the selection into the trigger and returns it, while Cancel or closing
 * the window returns null.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Navigation;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;
using TelmeVan.AccessUI.Wpf.Helper;
using PresentationUI.Util;
using TelmeVan.Common.Security;
using TelmeVan.Access;
using TelmeVan.Common;
using TelmeVan.AccessUI.Properties;
using System.Windows.Forms;
using TelmeVan.AccessUI.Wizards;
using TelmeVan.AccessUI.Wpf;
using TelmeVan.Data;
using Trigger = TelmeVan.AccessUI.Objects.Global.Trigger;
using MessageBox = System.Windows.MessageBox;
using TriggerAction = TelmeVan.AccessUI.Objects.Global.TriggerAction;
using TriggerActionCollection = TelmeVan.AccessUI.Collections.Global.TriggerActionCollection;
using DownloadStatus = TelmeVan.Access.Common.DownloadStatus;


namespace TelmeVan.AccessUI.Wizards
{
  /// <summary>
  /// Interaction logic for TriggerResponseWizardPageFunction.xaml
  /// </summary>
  public partial class TriggerResponseWizardPageFunction : PageFunction<Trigger>
  {
        #region Private Variables

        /// <summary>
        /// Action group NodeId mapped to the rows shown in the action list view; the list view is
        /// bound straight to the stored list, so a group without an entry shows an empty list.
        /// </summary>
        private Dictionary<short, List<ActionListItem>> _mapActionGroupIdToActions = new Dictionary<short, List<ActionListItem>>();
        /// <summary>
        /// Passed on unchanged to every child wizard this page opens.
        /// </summary>
        private ImageList _imageList;

        /// <summary>
        /// When false and the user lacks the EditHardware role, the constructor hides Finish.
        /// </summary>
        bool _isNew;
        /// <summary>
        /// Guards the one-time load in Loaded, which runs again each time this page is shown on
        /// returning from a child wizard page; without it the radio buttons would be reset from the
        /// trigger on every return.
        /// </summary>
        bool _initialLoadComplete;

        /// <summary>
        /// Its procedure, action group and mode fields are written only on Finish, while its
        /// ChangeResult collects the change results of every child wizard that returns a result.
        /// </summary>
        Trigger _trigger;
        /// <summary>
        /// Opened with the system database connection string when the page is built; used for the
        /// controller node query and for the controller lookups when an edited action returns.
        /// </summary>
        PremisysDataContext _context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);
        /// <summary>
        /// Controller nodes whose UI_ID equals the full type name of SCP, loaded once and passed to
        /// GetControllerIdAndName.
        /// </summary>
        List<Node> _allControllerNodes = new List<Node>();


        /// <summary>
        /// Each of these three objects is created by AddChild before its wizard opens, so the
        /// matching Return handler can remove it from the collection and delete it when that wizard
        /// returns no result.
        /// </summary>
        TriggerProcedure _newProcedure;
        TriggerActionGroup _newActionGroup;
        TriggerAction _newAction;

        /// <summary>
        /// Provides the Actions, ActionGroups and Procedures collections and the Link tree, and is
        /// handed to every child wizard.
        /// </summary>
        GlobalTriggerCollection _globalTriggerCollection;

        /// <summary>
        /// Captured on the first Loaded; every child wizard and the Previous button go through it.
        /// </summary>
        NavigationService _navigationService;

        /// <summary>
        /// Procedure NodeId mapped to its action group items; a procedure with no entry, or a
        /// negative id, leaves the action group combo empty.
        /// </summary>
        Dictionary<short, List<NodeListItem<TriggerActionGroup>>> _mapProcedureIdToActionGroups;

        /// <summary>
        /// These three fields hold the item being edited across the navigation to a child wizard,
        /// so its Return handler updates that same item.
        /// </summary>
        ActionListItem _currentEditingItem;
        NodeListItem<TriggerActionGroup> _currentEditingActionGroup;
        NodeListItem<TriggerProcedure> _currentEditingProcedure;
        /// <summary>
        /// Clicking the same header again flips this direction; a different header starts again at
        /// ascending.
        /// </summary>
        GridViewColumnHeader _lastSortHeader;
        ListSortDirection _lastSortDirection;

        /// <summary>
        /// Found in Loaded; its Closing handler is attached there and detached on every path that
        /// leaves this page.
        /// </summary>
        Window _hostingWindow;

        /// <summary>
        /// Source for the procedure Find dialog and the item it selects from.
        /// </summary>
        List<NodeListItem<TriggerProcedure>> _procedures;
        /// <summary>
        /// Tracks the action group combo's ItemsSource and is null when the selected procedure has
        /// no groups, which makes the action group Find button do nothing.
        /// </summary>
        List<NodeListItem<TriggerActionGroup>> _actionGroups;

        #endregion

        #region Constructor

        /// <summary>
        /// Stores its arguments and applies UI restrictions but loads no data; loading waits for
        /// Loaded. Without Create permission on the trigger's groups, Finish is hidden and the
        /// whole content is disabled. When the trigger is not new and the user lacks the
        /// EditHardware role, only Finish is hidden.
        /// </summary>
        public TriggerResponseWizardPageFunction(GlobalTriggerCollection globalTriggerCollection, Trigger trigger, ImageList imageList, bool isNew)
        {
            InitializeComponent();

            _globalTriggerCollection = globalTriggerCollection;

            _isNew = isNew;

            _trigger = trigger;
            _trigger.ChangeResult = new DownloadStatus.DownloadChangeResult(); // Set this so fix "not dirty" trigger exception
            _imageList = imageList;

            // set security
            if (!GroupSecurity.UserHasObjectPermission(_trigger.MapGroupIdToSecurity, AccessPermissionType.Create))
            {
                _buttonFinished.Visibility = Visibility.Hidden;
                _pageContent.IsEnabled = false;
            }

            // The Add Action click handler reads Actions directly, so its button is hidden when
            // there is no Actions collection.
            if (_globalTriggerCollection.Actions == null)
            {
                _buttonAddAction.Visibility = Visibility.Hidden;
            }

            if (!_isNew && !System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.EditHardware))
            {
                _buttonFinished.Visibility = Visibility.Hidden;
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Needs both combos to hold a selection, even in Abort mode where the action group combo
        /// is disabled; otherwise it shows a validation message and returns false.
        /// </summary>
        bool IsValid()
        {
            bool result = true;
            if (_comboBoxProcedure.SelectedItem == null || _comboBoxActionGroup.SelectedItem == null)
            {
                result = false;
                MessageBox.Show(ResUI.A_Procedure_and_Action_Group_must_be_selected_, ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
            return result;
        }

        /// <summary>
        /// Shows the cross-controller label and returns true when the response may span
        /// controllers. That is the case when the triggering point has no controller (-1), when the
        /// selected procedure is cross-controller, or when its controller differs from the point's.
        /// Example: point on controller 3 and procedure on 5 gives true; procedure on 3 gives
        /// false. A procedure with controller -1 that is not cross-controller, or no procedure
        /// selected, gives false.
        /// </summary>
        bool DetermineIfRequiresHostCommunication()
        {
            // Holds at most the single controller of the triggering point.
            List<short> controllerIds = new List<short>();
            Visibility result = Visibility.Hidden;


            // get controllerId of the triggering point.
            short controllerId = _trigger.GetControllerIdOfTriggeringPoint();

            // get selected procedure
            if (controllerId != -1)
            {
                controllerIds.Add(controllerId);
            }
            else
            {
                result = Visibility.Visible;
            }

            if (_comboBoxProcedure.SelectedItem != null && result != Visibility.Visible)
            {
                NodeListItem<TriggerProcedure> selectedItem = (NodeListItem<TriggerProcedure>)_comboBoxProcedure.SelectedItem;

                // Builds the procedure object from its node id on first use and caches it on the
                // item, so later reads reuse it; the same lazy pattern appears throughout this
                // page.
                if (selectedItem.AccessObject == null)
                {
                    selectedItem.AccessObject = new TriggerProcedure(selectedItem.NodeId);
                }

                TriggerProcedure selectedProcedure = selectedItem.AccessObject;
                if (!selectedProcedure.IsCrossController && selectedProcedure.ControllerId != -1)
                {
                    if (!controllerIds.Contains(selectedProcedure.ControllerId))
                    {
                        result = Visibility.Visible;
                    }
                }
                else if (selectedProcedure.IsCrossController)
                {
                    result = Visibility.Visible;
                }
            }

            _labelCrossController.Visibility = result;

            return result == Visibility.Visible;
        }

        #endregion

        #region Control Events

        #region Button Events

        /// <summary>
        /// The Closing handler is detached before going back because, left attached, closing the
        /// window from the earlier page would still run this page's handler, cancel the close and
        /// return null from here; Loaded attaches it again if the user comes back.
        /// </summary>
        private void _buttonPrevious_Click(object sender, RoutedEventArgs e)
        {
            if (_hostingWindow != null)
            {
                _hostingWindow.Closing -= _hostingWindow_Closing;
            }

            if (_navigationService.CanGoBack)
            {
                _navigationService.GoBack();
            }
        }

        /// <summary>
        /// Only a valid selection is written into the trigger and returned to the caller.
        /// </summary>
        private void _buttonFinished_Click(object sender, RoutedEventArgs e)
        {
            if (IsValid())
            {
                // Fix up procedure and action group
                _trigger.ProcedureId = ((NodeListItem<TriggerProcedure>)_comboBoxProcedure.SelectedItem).NodeId;

                _trigger.ActionGroupId = ((NodeListItem<TriggerActionGroup>)_comboBoxActionGroup.SelectedItem).NodeId;


                // Maps the radio buttons onto a three-state value: Execute gives true, Resume
                // gives false, and Abort (neither checked) gives null; Loaded applies the reverse
                // mapping.
                if (_radioButtonExecute.IsChecked == true)
                {
                    _trigger.ExecuteActionGroup = true;
                }
                else if (_radioButtonResume.IsChecked == true)
                {
                    _trigger.ExecuteActionGroup = false;
                }
                else
                {
                    _trigger.ExecuteActionGroup = null;
                }


                // Check for cross controller confirmation if necessary
                if (DetermineIfRequiresHostCommunication())
                {
                    // check to see if user wants to see confirmation message
                    UserPreferencesManager upMgr = UserPreferencesManager.Instance();

                    // The confirmation appears only when the user preference asks for it. If the
                    // dialog is not confirmed, the page stays open with its Closing handler still
                    // attached, while the trigger already holds the values written above.
                    if (upMgr.HasCrossControllerTriggersConfirmation)
                    {
                        ConfirmCrossControllerDialogWindow win = new ConfirmCrossControllerDialogWindow(ConfirmCrossControllerDialogWindow.CrossControllerConfirmationType.Triggers);

                        bool? result = win.ShowDialog();

                        if (result != true) return;
                    }
                }

                // clean up hosting window.
                _hostingWindow.Closing -= _hostingWindow_Closing;

                // Ends this page function and hands the edited trigger to whoever subscribed to
                // Return.
                OnReturn(new ReturnEventArgs<Trigger>(_trigger));
            }
        }

        /// <summary>
        /// Cancelling returns a null result, so the caller receives no trigger.
        /// </summary>
        private void _buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            // clean up hosting window.
            _hostingWindow.Closing -= _hostingWindow_Closing;

            OnReturn(null);
        }

        /// <summary>
        /// Closing the hosting window is cancelled and turned into a null return, so the caller
        /// decides what happens to the window. The handler detaches itself first, so a later close
        /// of the same window is no longer routed here.
        /// </summary>
        private void _hostingWindow_Closing(object sender, CancelEventArgs e)
        {
            e.Cancel = true;
            _hostingWindow.Closing -= _hostingWindow_Closing;

            OnReturn(null);
        }

        private void TriggerResponseWizardPageFunction_Loaded(object sender, RoutedEventArgs e)
        {
            // The hosting window is only reachable once the page sits in its window's visual tree,
            // which is why this lookup happens in Loaded and not in the constructor.
            _hostingWindow = UIElementHelper.TryFindParent<Window>(this);

            // setting host window title as in the old UI we let the host window handle it
            _hostingWindow.Title = ResUI.Trigger_Wizard___Procedure___Action_Group;

            // Removing before adding keeps exactly one subscription, however many times Loaded
            // runs.
            _hostingWindow.Closing -= _hostingWindow_Closing;
            _hostingWindow.Closing += _hostingWindow_Closing;

            if (_navigationService == null)
            {
                _navigationService = System.Windows.Navigation.NavigationService.GetNavigationService(this);
            }

            if (!_initialLoadComplete)
            {
                // Compares each node's UI_ID with the full type name string of SCP.
                _allControllerNodes = _context.Nodes.Where(nodes => nodes.UI_ID == typeof(SCP).ToString()).ToList();

                // The false argument marks this as the first load; the Return handlers call it
                // with true after a child wizard changes data.
                LoadProceduresAndActionGroups(false);

                // A null ExecuteActionGroup checks Abort, which in turn disables the action group
                // combo through its Checked handler.
                if (_trigger.ExecuteActionGroup != null)
                {
                    if ((bool)_trigger.ExecuteActionGroup)
                    {
                        _radioButtonExecute.IsChecked = true;
                    }
                    else
                    {
                        _radioButtonResume.IsChecked = true;
                    }
                }
                else
                {
                    _radioButtonAbort.IsChecked = true;
                }

                _initialLoadComplete = true;
            }

            // Runs on every Loaded, so system-generated triggers can never be finished from this
            // page; this sets IsEnabled and is separate from the Visibility the constructor may
            // have set.
            _buttonFinished.IsEnabled = !_trigger.IsSystemGenerated;
        }

        #endregion

        #region Combo Box Events

        /// <summary>
        /// A null selection, as can happen while the lists are reloaded, is ignored and leaves the
        /// action group combo as it was. Example: choosing procedure 7 with an entry in the map
        /// shows its groups and selects the first; a procedure with id -1 or no entry clears the
        /// groups and the _actionGroups list.
        /// </summary>
        private void _comboBoxProcedure_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (_comboBoxProcedure.SelectedItem != null)
            {
                short procId = ((NodeListItem<TriggerProcedure>)_comboBoxProcedure.SelectedItem).NodeId;

                if (procId > -1 && _mapProcedureIdToActionGroups.ContainsKey(procId))
                {
                    _actionGroups = _mapProcedureIdToActionGroups[procId];
                    _comboBoxActionGroup.ItemsSource = _actionGroups;
                    // The Return handlers rely on this path when they reselect a group by its id
                    // through SelectedValue.
                    _comboBoxActionGroup.SelectedValuePath = "NodeId";
                    _comboBoxActionGroup.DisplayMemberPath = "Name";

                    // Setting index 0 raises the action group SelectionChanged event, which fills
                    // the action list.
                    if (_comboBoxActionGroup.Items.Count > 0)
                    {
                        _comboBoxActionGroup.SelectedIndex = 0;
                    }
                }
                else
                {
                    _comboBoxActionGroup.ItemsSource = null;
                    _actionGroups = null;
                }

                // Updates the cross-controller label for the newly chosen procedure.
                DetermineIfRequiresHostCommunication();
            }
        }

        /// <summary>
        /// The list is cleared first, so a group without a map entry, or a cleared selection, shows
        /// no actions.
        /// </summary>
        private void _comboBoxActionGroup_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // reset current data.
            _listViewActions.ItemsSource = null;


            if (_comboBoxActionGroup.SelectedItem != null)
            {
                List<ActionListItem> listItems = new List<ActionListItem>();

                NodeListItem<TriggerActionGroup> selectedItem = (NodeListItem<TriggerActionGroup>)_comboBoxActionGroup.SelectedItem;

                if (_mapActionGroupIdToActions.ContainsKey(selectedItem.NodeId))
                {
                    _listViewActions.ItemsSource = _mapActionGroupIdToActions[selectedItem.NodeId];
                }
            }
        }

        #endregion

        #region Search Events



        /// <summary>
        /// The filter is removed whenever the search box loses focus, even if text is still typed
        /// in it.
        /// </summary>
        private void _searchControl_SearchLostFocus(object sender, RoutedEventArgs e)
        {
            _listViewActions.Items.Filter = null;
            _listViewActions.Items.Refresh();
        }

        #endregion

        #region List View / Grid view header Events

        /// <summary>
        /// Both sides are upper-cased, which makes the match case-insensitive; a row matches when
        /// its Name or its Description contains the text. Example: "door" becomes "DOOR" and
        /// matches the name "Front Door". Empty text removes the filter.
        /// </summary>
        private void _searchControl_SearchTextChanged(object sender, TextChangedEventArgs e)
        {
            if (_searchControl.ControlText.Length == 0)
            {
                _listViewActions.Items.Filter = null;
                _listViewActions.Items.Refresh();
            }
            else
            {
                // Filter items
                string filterString = _searchControl.ControlText.ToUpper();

                _listViewActions.Items.Filter = delegate (object item)
                {
                    ActionListItem ai = (ActionListItem)item;
                    return ai.DatabaseNode.Description.ToUpper().Contains(filterString) ||
                           ai.DatabaseNode.Name.ToUpper().Contains(filterString);
                };
                _listViewActions.Items.Refresh();
            }
        }

        /// <summary>
        /// Identifies the header by comparing its displayed text with the localized Name and
        /// Description resource strings, and ignores any other header. The sort uses a property
        /// path into DatabaseNode.
        /// </summary>
        [Localizable(false)]
        private void GridViewColumnHeader_Click(object sender, RoutedEventArgs e)
        {
            if (e.OriginalSource is GridViewColumnHeader)
            {
                ListSortDirection direction = ListSortDirection.Ascending;

                GridViewColumnHeader headerClicked = (e.OriginalSource as GridViewColumnHeader);
                if (headerClicked == _lastSortHeader)
                {
                    if (_lastSortDirection == ListSortDirection.Ascending)
                    {
                        direction = ListSortDirection.Descending;
                    }
                    else
                    {
                        direction = ListSortDirection.Ascending;
                    }
                }

                string sortByStr = string.Empty;
                // The property paths are literals that match members of
                // ActionListItem.DatabaseNode.
                if (headerClicked.Content?.ToString() == Properties.Resources.Name)
                {
                    sortByStr = "DatabaseNode.Name";
                }
                else if (headerClicked.Content?.ToString() == Properties.Resources.DescriptionLabel2)
                {
                    sortByStr = "DatabaseNode.Description";
                }

                if (sortByStr != string.Empty)
                {
                    _listViewActions.Items.SortDescriptions.Clear();
                    _listViewActions.Items.SortDescriptions.Add(new SortDescription(sortByStr, direction));
                    _listViewActions.Items.Refresh();

                    // The clicked header gets an up or down arrow template, and the previously
                    // sorted header loses its arrow.
                    if (direction == ListSortDirection.Ascending)
                    {
                        headerClicked.Column.HeaderTemplate = _listViewActions.Resources["HeaderTemplateArrowUp"] as DataTemplate;
                    }
                    else
                    {
                        headerClicked.Column.HeaderTemplate = _listViewActions.Resources["HeaderTemplateArrowDown"] as DataTemplate;
                    }

                    if (_lastSortHeader != null && _lastSortHeader != headerClicked)
                    {
                        _lastSortHeader.Column.HeaderTemplate = null;
                    }

                    _lastSortHeader = headerClicked;
                    _lastSortDirection = direction;
                }
            }
        }

        /// <summary>
        /// The hyperlink's DataContext is the action row. The action object is built from the row's
        /// GlobalAction_ID on first use, then edited in the same hosting window. The row is
        /// remembered so the Return handler updates it.
        /// </summary>
        private void Hyperlink_Click(object sender, RoutedEventArgs e)
        {
            _currentEditingItem = (ActionListItem)((Hyperlink)e.Source).DataContext;

            if (_currentEditingItem.Action == null)
            {
                _currentEditingItem.Action = new TriggerAction(_currentEditingItem.DatabaseAction.GlobalAction_ID);
            }

            // show action editing in same hosting window
            ActionWizardPageFunction wizard = new ActionWizardPageFunction(_globalTriggerCollection, _currentEditingItem.Action, Wpf.Controls.TriggerStartingPosition.Trigger, _imageList, false);
            wizard.Return += EditActionWizard_Return;

            _navigationService.Navigate(wizard);
        }

        [Localizable(false)]
        private void EditActionWizard_Return(object sender, ReturnEventArgs<TriggerAction> e)
        {
            if (e != null && e.Result != null)
            {
                TriggerAction updatedAction = e.Result;

                // log change
                _trigger.ChangeResult.MergeChangeResult(updatedAction.ChangeResult);


                LinkNode linkedNodes = LinkNodeManager.GetLinkNodeCollectionFromChildren<TriggerActionCollection>(_globalTriggerCollection.Link);

                if (linkedNodes.Children.Count > 0)
                {
                    // Stops at the first link node whose Id matches the action's id.
                    foreach (LinkNode node in linkedNodes.Children)
                    {
                        // look for this objects node.
                        if (node.Id == updatedAction.ActionId)
                        {
                            node.Name = updatedAction.Name;
                            node.Description = updatedAction.Description;
                            node.ModifiedDateTime = updatedAction.Modified_TimeStamp;
                            break;
                        }
                    }
                }


                // Set controller id
                short controllerId = -1;
                // GoTo actions skip the controller lookup and keep -1 and "N/A".
                string controllerName = "N/A";
                // lookup controller info
                if (updatedAction.ActionType != (short)GroupActionType.GoTo)
                {
                    GlobalTriggerHelper.GetControllerIdAndName(_context, _allControllerNodes, updatedAction.ControllerId, out controllerId, out controllerName);
                }

                _currentEditingItem.Action = updatedAction;
                _currentEditingItem.UpdateInfoFromAction();
                _currentEditingItem.ControllerId = controllerId;
                _currentEditingItem.Controller = controllerName;


                NodeListItem<TriggerActionGroup> currentSelectedActionGroup = (NodeListItem<TriggerActionGroup>)_comboBoxActionGroup.SelectedItem;
                if (currentSelectedActionGroup.AccessObject == null)
                {
                    currentSelectedActionGroup.AccessObject = new TriggerActionGroup(currentSelectedActionGroup.NodeId);
                }

                TriggerActionGroup acctionGroup = currentSelectedActionGroup.AccessObject;


                // now update the collection with the new object.
                var actionQuery = from sortedAction in acctionGroup.SortedActions
                                  where
                                        sortedAction.Value.ActionId == updatedAction.ActionId
                                  select sortedAction;

                // The edited action must already be in the group's SortedActions, since First
                // throws when nothing matches; the action keeps its existing position key.
                short index = actionQuery.First().Key;

                acctionGroup.SortedActions[index] = updatedAction;
                acctionGroup.UpdateCrossController();


                NodeListItem<TriggerProcedure> currentSelectedProcedure = (NodeListItem<TriggerProcedure>)_comboBoxProcedure.SelectedItem;
                if (currentSelectedProcedure.AccessObject == null)
                {
                    currentSelectedProcedure.AccessObject = new TriggerProcedure(currentSelectedProcedure.NodeId);
                }
                TriggerProcedure procedure = currentSelectedProcedure.AccessObject;
                procedure.UpdateCrossController();


                // The list view binds to the same row objects, so a refresh is enough to show the
                // updated name and controller.
                _listViewActions.Items.Refresh();

                DetermineIfRequiresHostCommunication();
            }
        }

        #endregion

        #region New - Button Events

        /// <summary>
        /// Needs Create permission on the actions collection. AddChild creates the action before
        /// the wizard opens and can throw AddChildLimitExceededException, which is shown as a
        /// message. A Return with no result removes and deletes that action again.
        /// </summary>
        private void _buttonAddAction_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // is the user allowed to add it
                if (_globalTriggerCollection.Actions.UserHasPermission(AccessPermissionType.Create))
                {
                    _newAction = (TriggerAction)_globalTriggerCollection.Actions.AddChild();

                    // show action editing in same hosting window
                    ActionWizardPageFunction wizard = new ActionWizardPageFunction(_globalTriggerCollection, _newAction, Wpf.Controls.TriggerStartingPosition.Trigger, _imageList, true);
                    wizard.Return += NewActionWizard_Return;

                    _navigationService.Navigate(wizard);
                }
                else
                {
                    MessageBox.Show(ResUI.Add_access_is_denied, ResUI.Access_Is_Denied, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                }
            }
            catch (AddChildLimitExceededException ex)
            {
                MessageBox.Show(ex.Message, Properties.Resources.LimitExceeded, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        /// <summary>
        /// Appends the new action to the selected group and decides whether the group, and then the
        /// procedure, become cross-controller. The group is always saved, while the procedure is
        /// saved only when it changed. The lists are then reloaded with the selection restored. A
        /// Return with no result deletes the action created by AddChild.
        /// </summary>
        private void NewActionWizard_Return(object sender, ReturnEventArgs<TriggerAction> e)
        {
            if (e != null && e.Result != null)
            {
                TriggerAction newAction = e.Result;

                // log change
                _trigger.ChangeResult.MergeChangeResult(newAction.ChangeResult);

                NodeListItem<TriggerProcedure> currentSelectedProcedure = (NodeListItem<TriggerProcedure>)_comboBoxProcedure.SelectedItem;
                if (currentSelectedProcedure.AccessObject == null)
                {
                    currentSelectedProcedure.AccessObject = new TriggerProcedure(currentSelectedProcedure.NodeId);
                }
                TriggerProcedure procedure = currentSelectedProcedure.AccessObject;


                NodeListItem<TriggerActionGroup> currentSelectedColAG = (NodeListItem<TriggerActionGroup>)_comboBoxActionGroup.SelectedItem;
                if (currentSelectedColAG.AccessObject == null)
                {
                    currentSelectedColAG.AccessObject = new TriggerActionGroup(currentSelectedColAG.NodeId);
                }

                TriggerActionGroup actionGroup = currentSelectedColAG.AccessObject;


                // now put the action into the collection
                short index = (short)actionGroup.SortedActions.Count;
                actionGroup.SortedActions.Add(index, newAction);


                bool procedureChanged = false;
                bool actionGroupChanged = false;

                // A group that is already cross-controller is left unchanged. Otherwise, with the
                // group on controller 4: a manual selection of [4] leaves it unchanged, [6] or [4,
                // 6] makes it cross-controller, and automatic selection always does. With no
                // selection flag, a non-GoTo action on -1 or another controller does too. A manual
                // selection of no controllers, or a GoTo with no flag, leaves it unchanged.
                if (!actionGroup.IsCrossController)
                {
                    List<short> actionGroupControllers = new List<short>();
                    actionGroupControllers.Add(actionGroup.ControllerId);

                    if (newAction.IsControllerSelectionAutomatic.HasValue)
                    {
                        if (!newAction.IsControllerSelectionAutomatic.Value)
                        {
                            if (newAction.Controllers.Count > 1)
                            {
                                actionGroupChanged = true;
                            }
                            else if (newAction.Controllers.Count == 1 && !actionGroupControllers.Contains(newAction.Controllers[0]))
                            {
                                actionGroupChanged = true;
                            }
                        }
                        else if (newAction.IsControllerSelectionAutomatic.Value)
                        {
                            actionGroupChanged = true;
                        }
                    }
                    else
                    {
                        if (newAction.ActionType != (short)GroupActionType.GoTo)
                        {
                            if (newAction.ControllerId == -1)
                            {
                                actionGroupChanged = true;
                            }
                            else if (!actionGroupControllers.Contains(newAction.ControllerId))
                            {
                                actionGroupChanged = true;
                            }
                        }
                    }

                    // A group that spans controllers forces a procedure that does not yet span
                    // them to become cross-controller as well, with controller -1.
                    if (actionGroupChanged)
                    {
                        actionGroup.IsCrossController = true;
                        actionGroup.ControllerId = -1;

                        // Also update the procedure if it has changed.
                        if (!procedure.IsCrossController)
                        {
                            procedure.IsCrossController = true;
                            procedure.ControllerId = -1;
                            procedureChanged = true;
                        }
                    }
                }

                actionGroup.Update();

                if (procedureChanged)
                {
                    procedure.Update();
                }

                // reload list and reset current selected item
                LoadProceduresAndActionGroups(true);

                // The procedure is reselected first because its SelectionChanged fills the action
                // group combo, so the group id can only be matched afterwards.
                _comboBoxProcedure.SelectedValue = procedure.ProcedureId;
                _comboBoxActionGroup.SelectedValue = actionGroup.ActionGroupId;


            }
            else
            {
                // A Return with no result removes and deletes the placeholder that AddChild
                // created for this wizard.
                _globalTriggerCollection.Actions.Remove(_newAction);
                _newAction.Delete();
            }
        }

        /// <summary>
        /// Follows the same permission, AddChild and limit-exceeded pattern as adding an action,
        /// but for the action group collection.
        /// </summary>
        private void _buttonAddActionGroup_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // is the user allowed to add it
                if (_globalTriggerCollection.ActionGroups.UserHasPermission(AccessPermissionType.Create))
                {
                    _newActionGroup = (TriggerActionGroup)_globalTriggerCollection.ActionGroups.AddChild();

                    ActionGroupWizardPageFunction wizard = new ActionGroupWizardPageFunction(_globalTriggerCollection, _newActionGroup, Wpf.Controls.TriggerStartingPosition.Trigger, _imageList, true);
                    wizard.Return += NewActionGroupWizard_Return;

                    // Navigate to the first wizard page
                    _navigationService.Navigate(wizard);
                }
                else
                {
                    MessageBox.Show(ResUI.Add_access_is_denied, ResUI.Access_Is_Denied, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                }
            }
            catch (AddChildLimitExceededException ex)
            {
                MessageBox.Show(ex.Message, Properties.Resources.LimitExceeded, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        /// <summary>
        /// Appends the new group to the selected procedure at key Count. The procedure becomes
        /// cross-controller when either side already is, or when both have real controllers that
        /// differ. Example: procedure on controller 2 and group on 5 makes it cross-controller,
        /// while a group on -1 leaves it unchanged. The procedure is then saved.
        /// </summary>
        private void NewActionGroupWizard_Return(object sender, ReturnEventArgs<TriggerActionGroup> e)
        {
            if (e != null && e.Result != null)
            {
                TriggerActionGroup newActionGroup = e.Result;

                NodeListItem<TriggerProcedure> currentSelectedProcedure = (NodeListItem<TriggerProcedure>)_comboBoxProcedure.SelectedItem;

                // log change
                _trigger.ChangeResult.MergeChangeResult(newActionGroup.ChangeResult);


                if (currentSelectedProcedure.AccessObject == null)
                {
                    currentSelectedProcedure.AccessObject = new TriggerProcedure(currentSelectedProcedure.NodeId);
                }

                // now put the new action group into the collection
                short index = (short)currentSelectedProcedure.AccessObject.SortedActionGroups.Count;
                currentSelectedProcedure.AccessObject.SortedActionGroups.Add(index, newActionGroup);


                if (!newActionGroup.IsCrossController && !currentSelectedProcedure.AccessObject.IsCrossController)
                {
                    if (newActionGroup.ControllerId != currentSelectedProcedure.AccessObject.ControllerId && newActionGroup.ControllerId != -1 && currentSelectedProcedure.AccessObject.ControllerId != -1)
                    {
                        currentSelectedProcedure.AccessObject.IsCrossController = true;
                        currentSelectedProcedure.AccessObject.ControllerId = -1;
                    }
                }
                else
                {
                    currentSelectedProcedure.AccessObject.IsCrossController = true;
                    currentSelectedProcedure.AccessObject.ControllerId = -1;
                }

                currentSelectedProcedure.AccessObject.Update();

                // reload list and reset current selected item
                try
                {
                    // Any exception from the reload or the reselection is caught and ignored, so
                    // the page stays open with whatever the lists then hold.
                    LoadProceduresAndActionGroups(true);

                    _comboBoxProcedure.SelectedValue = currentSelectedProcedure.AccessObject.ProcedureId;
                    _comboBoxActionGroup.SelectedValue = newActionGroup.ActionGroupId;
                }
                catch
                {
                }
            }
            else
            {
                // A Return with no result removes and deletes the placeholder group that AddChild
                // created.
                _globalTriggerCollection.ActionGroups.Remove(_newActionGroup);
                _newActionGroup.Delete();
            }
        }

        #endregion

        #region Edit - Button Events

        /// <summary>
        /// Expects an action group to be selected. The wizard opens when the user has Read
        /// permission on that group, and otherwise an edit-denied message is shown.
        /// </summary>
        private void _buttonEditActionGroup_Click(object sender, RoutedEventArgs e)
        {
            _currentEditingActionGroup = (NodeListItem<TriggerActionGroup>)_comboBoxActionGroup.SelectedItem;
            if (_currentEditingActionGroup.AccessObject == null)
            {
                _currentEditingActionGroup.AccessObject = new TriggerActionGroup(_currentEditingActionGroup.NodeId);
            }

            TriggerActionGroup actionGroup = _currentEditingActionGroup.AccessObject;

            if (GroupSecurity.UserHasObjectPermission(actionGroup.MapGroupIdToSecurity, AccessPermissionType.Read))
            {
                ActionGroupWizardPageFunction wizard = new ActionGroupWizardPageFunction(_globalTriggerCollection, actionGroup, Wpf.Controls.TriggerStartingPosition.Trigger, _imageList, false);
                wizard.Return += EditActionGroupWizard_Return;

                _navigationService.Navigate(wizard);
            }
            else
            {
                MessageBox.Show(ResUI.Edit_access_is_denied, ResUI.Edit_Is_Denied, MessageBoxButton.OK, MessageBoxImage.Exclamation);
            }
        }

        /// <summary>
        /// Merges the change log and renames the group's link node. It then refreshes the combo
        /// item from the returned group and recomputes the procedure's cross-controller state
        /// before reloading. A Return with no result needs no cleanup, because the group already
        /// existed.
        /// </summary>
        private void EditActionGroupWizard_Return(object sender, ReturnEventArgs<TriggerActionGroup> e)
        {
            if (e != null && e.Result != null)
            {
                TriggerActionGroup updatedActionGroup = e.Result;

                // log change
                _trigger.ChangeResult.MergeChangeResult(updatedActionGroup.ChangeResult);


                LinkNode linkedNodes = LinkNodeManager.GetLinkNodeCollectionFromChildren<TriggerActionGroupCollection>(_globalTriggerCollection.Link);

                if (linkedNodes.Children.Count > 0)
                {
                    foreach (LinkNode node in linkedNodes.Children)
                    {
                        // look for this objects node.
                        if (node.Id == updatedActionGroup.ActionGroupId)
                        {
                            node.Name = updatedActionGroup.Name;
                            node.Description = updatedActionGroup.Description;
                            node.ModifiedDateTime = updatedActionGroup.Modified_TimeStamp;
                            break;
                        }
                    }
                }

                _currentEditingActionGroup.UpdateInfoFromObject(updatedActionGroup);


                NodeListItem<TriggerProcedure> currentSelectedProcedure = (NodeListItem<TriggerProcedure>)_comboBoxProcedure.SelectedItem;
                if (currentSelectedProcedure.AccessObject == null)
                {
                    currentSelectedProcedure.AccessObject = new TriggerProcedure(currentSelectedProcedure.NodeId);
                }
                TriggerProcedure procedure = currentSelectedProcedure.AccessObject;
                procedure.UpdateCrossController();


                // reload list and reset current selected item
                LoadProceduresAndActionGroups(true);

                // Clearing the group selection first makes the later reselection a real change, so
                // the action list is refilled even when the same group id is chosen again.
                _comboBoxActionGroup.SelectedItem = null;
                _comboBoxProcedure.SelectedValue = procedure.ProcedureId;
                _comboBoxActionGroup.SelectedValue = _currentEditingActionGroup.AccessObject.ActionGroupId;
            }
        }


        /// <summary>
        /// Follows the same permission, AddChild and limit-exceeded pattern for procedures; note
        /// that this path shows the Add_Is_Denied title.
        /// </summary>
        private void _buttonAddProcedure_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // is the user allowed to add it
                if (_globalTriggerCollection.Procedures.UserHasPermission(AccessPermissionType.Create))
                {
                    _newProcedure = (TriggerProcedure)_globalTriggerCollection.Procedures.AddChild();

                    ProcedureWizardPageFunction wizard = new ProcedureWizardPageFunction(_globalTriggerCollection, _newProcedure, Wpf.Controls.TriggerStartingPosition.Trigger, _imageList, true);
                    wizard.Return += AddProcedureWizard_Return;

                    // Navigate to the first wizard page
                    _navigationService.Navigate(wizard);
                }
                else
                {
                    MessageBox.Show(ResUI.Add_access_is_denied, ResUI.Add_Is_Denied, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                }
            }
            catch (AddChildLimitExceededException ex)
            {
                MessageBox.Show(ex.Message, Properties.Resources.LimitExceeded, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        /// <summary>
        /// Only the procedure is reselected, and its SelectionChanged then selects that procedure's
        /// first action group, if it has any.
        /// </summary>
        private void AddProcedureWizard_Return(object sender, ReturnEventArgs<TriggerProcedure> e)
        {
            if (e != null && e.Result != null)
            {
                // log change
                _trigger.ChangeResult.MergeChangeResult(e.Result.ChangeResult);

                LoadProceduresAndActionGroups(true);
                _comboBoxProcedure.SelectedValue = e.Result.ProcedureId;
            }
            else
            {
                _globalTriggerCollection.Procedures.Remove(_newProcedure);
                _newProcedure.Delete();
            }
        }

        /// <summary>
        /// Expects a procedure to be selected and opens the procedure wizard when the user has Read
        /// permission on it.
        /// </summary>
        private void _buttonEditProcedure_Click(object sender, RoutedEventArgs e)
        {
            _currentEditingProcedure = (NodeListItem<TriggerProcedure>)_comboBoxProcedure.SelectedItem;

            _currentEditingActionGroup = null;
            if (_comboBoxActionGroup.SelectedItem != null)
            {
                _currentEditingActionGroup = (NodeListItem<TriggerActionGroup>)_comboBoxActionGroup.SelectedItem;
            }

            if (_currentEditingProcedure.AccessObject == null)
            {
                _currentEditingProcedure.AccessObject = new TriggerProcedure(_currentEditingProcedure.NodeId);
            }

            TriggerProcedure procedure = _currentEditingProcedure.AccessObject;

            if (GroupSecurity.UserHasObjectPermission(procedure.MapGroupIdToSecurity, AccessPermissionType.Read))
            {
                ProcedureWizardPageFunction wizard = new ProcedureWizardPageFunction(_globalTriggerCollection, procedure, Wpf.Controls.TriggerStartingPosition.Trigger, _imageList, false);
                wizard.Return += EditProcedureWizard_Return;

                _navigationService.Navigate(wizard);
            }
            else
            {
                MessageBox.Show(ResUI.Edit_access_is_denied, ResUI.Edit_Is_Denied, MessageBoxButton.OK, MessageBoxImage.Exclamation);
            }
        }

        /// <summary>
        /// Merges the change log, renames the procedure's link node, reloads the lists and
        /// reselects the procedure, whose SelectionChanged then picks its first action group.
        /// </summary>
        private void EditProcedureWizard_Return(object sender, ReturnEventArgs<TriggerProcedure> e)
        {
            if (e != null && e.Result != null)
            {
                TriggerProcedure updatedProcedure = e.Result;


                // log change
                _trigger.ChangeResult.MergeChangeResult(updatedProcedure.ChangeResult);


                LinkNode linkedNodes = LinkNodeManager.GetLinkNodeCollectionFromChildren<TriggerProcedureCollection>(_globalTriggerCollection.Link);

                if (linkedNodes.Children.Count > 0)
                {
                    foreach (LinkNode node in linkedNodes.Children)
                    {
                        // look for this objects node.
                        if (node.Id == updatedProcedure.ProcedureId)
                        {
                            node.Name = updatedProcedure.Name;
                            node.Description = updatedProcedure.Description;
                            node.ModifiedDateTime = updatedProcedure.Modified_TimeStamp;
                            break;
                        }
                    }
                }

                // reload list and reset current selected item
                LoadProceduresAndActionGroups(true);
                _comboBoxProcedure.SelectedValue = updatedProcedure.ProcedureId;
            }
        }

        #endregion

        #region Mode Radio Button Events

        /// <summary>
        /// Abort only disables the action group combo; its selection is kept, and IsValid still
        /// requires one.
        /// </summary>
        private void _radioButtonAbort_Checked(object sender, RoutedEventArgs e)
        {
            _comboBoxActionGroup.IsEnabled = false;
        }

        /// <summary>
        /// Execute and Resume both need an action group, so they enable the combo again.
        /// </summary>
        private void _radioButtonExecute_Checked(object sender, RoutedEventArgs e)
        {
            _comboBoxActionGroup.IsEnabled = true;
        }

        private void _radioButtonResume_Checked(object sender, RoutedEventArgs e)
        {
            _comboBoxActionGroup.IsEnabled = true;
        }

        #endregion

        #region Find Button Events

        /// <summary>
        /// Lists the nodes of all procedures with the current one preselected. When the dialog is
        /// confirmed, it selects the item whose NodeId and NameSpace_ID both match the chosen
        /// point; First throws if no item matches. Setting SelectedItem runs the procedure
        /// SelectionChanged logic.
        /// </summary>
        private void _buttonFindProcedure_Click(object sender, RoutedEventArgs e)
        {
            Node selectedNode = (_comboBoxProcedure.SelectedItem as NodeListItem<TriggerProcedure>)?.Node;

            var pointSelectionDialog = new PointSelectionWindow(_procedures.Select(n => n.Node).ToList(), selectedNode, Properties.Resources.Procedure);

            pointSelectionDialog.WindowStartupLocation = WindowStartupLocation.CenterOwner;
            
            bool? result = pointSelectionDialog.ShowDialog();
            if (result == true)
            {
                _comboBoxProcedure.SelectedItem = _procedures.First(n => n.NodeId == pointSelectionDialog.SelectedPoint.Node_ID &&
                                                                         n.Node.NameSpace_ID == pointSelectionDialog.SelectedPoint.NameSpace_ID);
            }
        }

        /// <summary>
        /// Works like the procedure Find, but over the current procedure's action groups. It
        /// returns before opening the dialog when there is no group list.
        /// </summary>
        private void _buttonFindActionGroup_Click(object sender, RoutedEventArgs e)
        {
            Node selectedItem = (_comboBoxActionGroup.SelectedItem as NodeListItem<TriggerActionGroup>)?.Node;
            if (_actionGroups == null) return;

            var pointSelectionDialog = new PointSelectionWindow(_actionGroups.Select(n => n.Node).ToList(), selectedItem, Properties.Resources.Action_Group);
            pointSelectionDialog.WindowStartupLocation = WindowStartupLocation.CenterOwner;

            bool? result = pointSelectionDialog.ShowDialog();
            if (result == true)
            {
                _comboBoxActionGroup.SelectedItem = _actionGroups.First(n => n.NodeId == pointSelectionDialog.SelectedPoint.Node_ID &&
                                                                             n.Node.NameSpace_ID == pointSelectionDialog.SelectedPoint.NameSpace_ID);
            }
        }
        #endregion
        #endregion
    }
}
