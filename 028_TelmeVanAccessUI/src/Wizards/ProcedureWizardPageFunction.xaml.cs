/*
 * Runs the WPF wizard page where a user names a trigger procedure, picks its action groups and
 * their order, and saves it. The user can also branch into the action group wizard to create or
 * edit a group. On first load the page reads every action group and the controller nodes from one
 * shared data context into _allActionGroups, which backs the list view. Check, uncheck and
 * child-wizard returns keep each selected item's SequenceNumber and the host-communication label
 * up to date. Finish validates the input, rebuilds the procedure's SortedActionGroups, decides
 * whether it is cross-controller, saves it and returns it to the caller. Cancel or closing the
 * window returns null.
 */
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Wpf;
using TelmeVan.AccessUI.Wpf.Controls;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Premisys;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using System.Linq;
using System.Collections.Generic;
using System.Data.Linq;
using TelmeVan.AccessUI.Collections.Global;
using System.ComponentModel;
using System.Windows.Forms;
using System.Linq.Expressions;
using MessageBox = System.Windows.MessageBox;
using DownloadStatus = TelmeVan.Access.Common.DownloadStatus;

namespace TelmeVan.AccessUI.Wizards
{
    /// <summary>
    /// Interaction logic for ProcedureWizardPageFunction.xaml
    /// </summary>
    public partial class ProcedureWizardPageFunction : System.Windows.Navigation.PageFunction<TriggerProcedure>
    {
        #region ReadOnlyFields

        /// <summary>
        /// When more than this many action groups are selected, the procedure is treated as
        /// cross-controller. DetermineIfRequiresHostCommunication and _buttonFinish_Click both
        /// apply this limit.
        /// </summary>
        private const short MAX_ACTION_GROUPS_FOR_CONTROLLER = 4;

        /// <summary>
        /// Image list passed on unchanged to every child action group wizard this page opens.
        /// </summary>
        private ImageList _imageList;

        #endregion ReadOnlyFields

        #region Fields

        private bool _isNew;

        /// <summary>
        /// Action group created by AddChild when the user starts a new one. It is kept here so that
        /// NewActionGroupWizard_Return can remove and delete it if that wizard returns no result.
        /// </summary>
        private TriggerActionGroup _newActionGroup;

        /// <summary>
        /// Loaded runs again each time navigation comes back to this page from a child wizard. This
        /// flag limits the database load and the list setup to the first Loaded.
        /// </summary>
        private bool _initialLoadComplete = false;

        /// <summary>
        /// Flags that start with Procedure and get the constructor's positions OR-ed in. They are
        /// handed to the breadcrumb control and to child wizards.
        /// </summary>
        private TriggerStartingPosition _breadcrumbPositions = TriggerStartingPosition.Procedure;

        private TriggerProcedure _procedure;

        private NavigationService _navigationService;

        private GlobalTriggerCollection _globalTriggerCollection;

        /// <summary>
        /// Backing list of the list view, holding every visible action group whether selected or
        /// not. Search filters and column sorts change only the view, so selection and sequence
        /// numbers are always read from this list.
        /// </summary>
        private List<ActionGroupListItem> _allActionGroups = new List<ActionGroupListItem>();

        /// <summary>
        /// Set by Hyperlink_Click and read by EditActionGroupWizard_Return, so the returned group
        /// updates the row that was clicked.
        /// </summary>
        private ActionGroupListItem _currentEditingItem;

        private GridViewColumnHeader _lastSortHeader;

        private ListSortDirection _lastSortDirection;

        /// <summary>
        /// One data context, created with the page, that serves every query here and every
        /// GlobalTriggerHelper call.
        /// </summary>
        private PremisysDataContext _context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);

        /// <summary>
        /// Controller nodes loaded once in the first Loaded and passed to GetControllerIdAndName to
        /// resolve controller names.
        /// </summary>
        private List<Node> _allControllerNodes = new List<Node>();

        /// <summary>
        /// Found in Loaded, so handlers that use it expect Loaded to have run first.
        /// </summary>
        private Window _hostingWindow;
        #endregion Fields

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="ProcedureWizardPageFunction"/> class.
        /// </summary>
        /// <param name="imageList">The image list.</param>
        public ProcedureWizardPageFunction(ImageList imageList)
        {
            // Builds the XAML controls. The other constructors chain here, so the named controls
            // already exist when they hide or disable _buttonFinish.
            InitializeComponent();
            this._imageList = imageList;
        }

        public ProcedureWizardPageFunction(GlobalTriggerCollection globalTriggerCollection, TriggerProcedure procedure, ImageList imageList, bool isNew)
             : this(globalTriggerCollection, procedure, TriggerStartingPosition.Procedure, imageList, isNew)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ProcedureWizardPageFunction"/> class.
        /// </summary>
        /// <param name="globalTriggerCollection">The global trigger collection.</param>
        /// <param name="procedure">The procedure to edit.</param>
        /// <param name="positions">The breadcrumb positions.</param>
        /// <param name="imageList">The image list.</param>
        /// <param name="isNew">Whether the procedure is new.</param>
        public ProcedureWizardPageFunction(GlobalTriggerCollection globalTriggerCollection, TriggerProcedure procedure, TriggerStartingPosition positions, ImageList imageList, bool isNew)
            : this(imageList)
        {

            // A procedure with no link is swapped for the access object of the link child whose Id
            // matches its Node_ID. That object is created on demand if the child has none yet. If
            // no child matches, the procedure passed in is kept.
            if (procedure.Link == null)
            {
                foreach (LinkNode child in globalTriggerCollection.Procedures.Link.Children)
                {
                    if (child.Id == procedure.Node_ID)
                    {
                        if (child.AccessObjectLink == null)
                        {
                            child.AccessObjectLink = LinkNodeManager.CreateAccessObject(child);
                        }
                        procedure = (TriggerProcedure)child.AccessObjectLink;
                        break;
                    }
                }
            }

            this._globalTriggerCollection = globalTriggerCollection;
            this._procedure = procedure;
            // Gives the procedure a fresh change result, so that only the changes made during this
            // wizard, including those merged from child wizards, are collected.
            this._procedure.ChangeResult = new DownloadStatus.DownloadChangeResult();
            this._isNew = isNew;
            this._breadcrumbPositions |= positions;

            // An existing procedure cannot be finished without the EditHardware role. A new one
            // keeps the button visible, subject to the Add permission check below.
            if (!this._isNew && !System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.EditHardware))
            {
                this._buttonFinish.Visibility = System.Windows.Visibility.Hidden;
            }

            if (!GroupSecurity.UserHasObjectPermission(this._procedure.MapGroupIdToSecurity, AccessPermissionType.Add))
            {
                this._buttonFinish.IsEnabled = false;
            }
        }

        #endregion Constructor

        #region Helper Methods

        /// <summary>
        /// Checks to see if a procedure is valid by seeing if the required name and action groups are 
        /// filled in.
        /// </summary>
        /// <returns></returns>
        private bool IsValid()
        {
            // Only one message is shown per check: a blank name stops the test before the
            // selection is looked at.
            bool result = true;
     
            // Check to see if the name is filled in.
            if (string.IsNullOrEmpty(_textBoxName.Text.Trim()))
            {
                result = false;
                MessageBox.Show(ResUI.Please_enter_a_name_before_continuing_, ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
            else
            {
                // Check to see if at least one checkbox is pressed in the
                // grid.
                ActionGroupListItem selected = _allActionGroups.FirstOrDefault(delegate(ActionGroupListItem listItem)
                                                    {
                                                        return listItem.IsSelected;
                                                    });
                if (selected == null)
                {
                    result = false;
                    MessageBox.Show(ResUI.At_least_one_Action_Group_must_be_selected_to_create_a_Procedure_, ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Hand);
                }
            }

            return result;
        }

        /// <summary>
        /// Asks GlobalTriggerHelper whether the procedure's controller can take this procedure and
        /// which index it gets. Returns true when it can or when the user accepts host
        /// communication instead, and false only when the user declines.
        /// </summary>
        private bool IsValidProcedureIndex()
        {
            short index = -1;
            bool result = GlobalTriggerHelper.IsValidProcedureIndex(_context, _procedure.ControllerId, _procedure.ProcedureId, out index);

            if (!result)
            {
                // The {0} placeholder receives Environment.NewLine to split the warning into
                // separate lines.
                string warningMessage = String.Format(ResUI.There_are_too_many_procedures_associated_with_the_specified_controller___This_procedure_will_require_host_communication__0__0_Do_you_still_want_to_create_this_procedure_, Environment.NewLine);

                if (MessageBoxResult.Yes == MessageBox.Show(warningMessage, ResUI.Warning, MessageBoxButton.YesNo, MessageBoxImage.Exclamation))
                {
                    // Accepting turns the procedure into a host-run, cross-controller one, so it
                    // no longer belongs to a controller or holds a controller index, and both are
                    // set to -1.
                    _procedure.IsCrossController = true;
                    _procedure.ControllerId = -1;
                    _procedure.MercuryIndex = -1;
                }
                else
                {
                    result = false;
                }
            }
            else
            {
                // On success the helper's out index becomes the procedure's MercuryIndex; it is
                // not assigned on the other paths.
                _procedure.MercuryIndex = index;
            }

            return result;
        }

        /// <summary>
        /// Iterates through the selected action groups to determine if any are cross controller action
        /// groups.  If they are, the system will display a warning label letting the user know that
        /// this trigger can only be run by the host.
        /// </summary>
        private bool DetermineIfRequiresHostCommunication()
        {
            // The three cross-controller rules checked below are: more than
            // MAX_ACTION_GROUPS_FOR_CONTROLLER groups selected; any selected group that is itself
            // cross-controller; or selected groups on more than one controller. For example, five
            // selected groups hit the first rule, and groups on controllers 3, 3 and 5 hit the
            // third, because the list grows to {3, 5}.
            List<ActionGroupListItem> actionGroups = _allActionGroups.FindAll(delegate(ActionGroupListItem selected)
                                                        {
                                                            return selected.IsSelected;
                                                        });

            bool isCrossController = false;
            if (actionGroups.Count > MAX_ACTION_GROUPS_FOR_CONTROLLER)
            {
                isCrossController = true;
            }
            else
            {
                List<short> foundControllers = new List<short>();
                foreach (ActionGroupListItem actionGroup in actionGroups)
                {
                    if (actionGroup.ActionGroup == null)
                    {
                        // List items built from the database hold no TriggerActionGroup until one
                        // is needed. This creates it from the database id so IsCrossController can
                        // be read, and keeps it on the item for later use.
                        actionGroup.ActionGroup = new TriggerActionGroup(actionGroup.DatabaseActionGroup.GlobalActionGroup_ID);
                    }

                    if (actionGroup.ActionGroup.IsCrossController)
                    {
                        isCrossController = true;
                        break;
                    }
                    else
                    {
                        if (!foundControllers.Contains(actionGroup.ControllerId))
                        {
                            foundControllers.Add(actionGroup.ControllerId);

                            if (foundControllers.Count > 1)
                            {
                                isCrossController = true;
                                break;
                            }
                        }
                    }
                }
            }


            // Besides returning the result, the method updates the warning label. Callers use the
            // label's visibility as the last known state.
            _labelRequiresHostCommunication.Visibility = isCrossController ? System.Windows.Visibility.Visible : System.Windows.Visibility.Hidden;
            return isCrossController;
        }

        #endregion Helper Methods

        #region Event Handlers

        /// <summary>
        /// Handles the Click event of the _buttonCreateActionGroup control.  When the button
        /// is clicked, a new action group wizard is started.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void _buttonCreateActionGroup_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The Add permission is checked on the action group collection before AddChild
                // creates the new group.
                if (_globalTriggerCollection.ActionGroups.UserHasPermission(AccessPermissionType.Add))
                {
                    // AddChild can throw AddChildLimitExceededException when the collection is
                    // full. The catch below shows its message and opens no wizard.
                    _newActionGroup = (TriggerActionGroup)_globalTriggerCollection.ActionGroups.AddChild();
                    ActionGroupWizardPageFunction newActionGroupWizard = new ActionGroupWizardPageFunction(_globalTriggerCollection, _newActionGroup, _breadcrumbPositions, _imageList, true);
                    // The new wizard reports back through Return, handled by
                    // NewActionGroupWizard_Return.
                    newActionGroupWizard.Return += new ReturnEventHandler<TriggerActionGroup>(NewActionGroupWizard_Return);
                    this._navigationService.Navigate(newActionGroupWizard);
                }
                else
                {
                    MessageBox.Show(ResUI.Add_access_is_denied, ResUI.Access_Is_Denied, MessageBoxButton.OK, MessageBoxImage.Warning);
                }
            }
            catch (TelmeVan.Data.AddChildLimitExceededException ae)
            {
                MessageBox.Show(ae.Message, TelmeVan.AccessUI.Properties.Resources.LimitExceeded, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        /// <summary>
        /// Handles the Return event of the NewActionGroupWizard control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Navigation.ReturnEventArgs{TriggerActionGroup}"/> instance containing the event data.</param>
        private void NewActionGroupWizard_Return(object sender, ReturnEventArgs<TriggerActionGroup> e)
        {
            // A null result means the child wizard was cancelled or closed.
            if(e != null && e.Result != null)
            { 
                TriggerActionGroup newActionGroup = e.Result;

                // Folds the child wizard's changes into this procedure's change result, so the
                // caller receives both.
                this._procedure.ChangeResult.MergeChangeResult(newActionGroup.ChangeResult);

                short controllerId = -1;
                string controller = "Multiple";
                // GetControllerIdAndName overwrites both starting values through its out
                // parameters. Its controller argument is the new group's ControllerId.
                GlobalTriggerHelper.GetControllerIdAndName(_context, _allControllerNodes, newActionGroup.ControllerId, out controllerId, out controller);
                

                // The count is taken before the new item is added, so it equals the next free
                // sequence number. With two groups already selected, the new one gets 2 and goes
                // last.
                short count = Convert.ToInt16(_allActionGroups.Where(delegate(ActionGroupListItem selected) { return selected.IsSelected; }).Count());
                // The item is created selected, so a newly created action group becomes part of
                // the procedure at once.
                ActionGroupListItem listItem = new ActionGroupListItem(_context, true, controllerId, controller, count, newActionGroup);
                this._allActionGroups.Add(listItem);

                this._listViewActionGroups.Items.Refresh();

                // Adding a selected group can only turn a procedure into a cross-controller one,
                // never back. So the check is repeated only while the label is hidden.
                if (this._labelRequiresHostCommunication.Visibility == System.Windows.Visibility.Hidden)
                {
                    DetermineIfRequiresHostCommunication();
                }
            }
            else
            {
                // Undoes the AddChild from _buttonCreateActionGroup_Click, removing the abandoned
                // group from the collection and deleting it.
                _globalTriggerCollection.ActionGroups.Remove((AccessBO)_newActionGroup);
                _newActionGroup.Delete();
            }
        }

        /// <summary>
        /// Handles the Click event of the _buttonFinish control.  When the
        /// finish button is hit, the procedure is validated, its selected action
        /// groups are collected and it is checked whether it requires host
        /// communication.  Then the permissions and the procedure are saved.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void _buttonFinish_Click(object sender, RoutedEventArgs e)
        {
            if (IsValid())
            {
                // Name and description are trimmed before saving, matching the trimmed name
                // checked in IsValid.
                this._procedure.Name = this._textBoxName.Text.Trim();
                this._procedure.Description = this._textBoxDescription.Text.Trim();

                // Clear out the sorted action groups.
                _procedure.SortedActionGroups.Clear();

                // Keys into SortedActionGroups count up from 0 in the order of the loop. For
                // example, groups with SequenceNumber 2, 0 and 1 are stored under keys 2, 0 and 1
                // by rank, with no gaps.
                short sequenceNumber = 0;

                // Distinct controller ids of the selected groups. Collecting stops once any group
                // is cross-controller, because the result is then already settled.
                List<short> controllersFound = new List<short>();
                bool isCrossController = false;

                // The loop iterates all selected action groups in sequence number order, so the
                // search filter and any column sort do not affect what is stored.
                foreach (ActionGroupListItem item in _allActionGroups.Where(g => g.IsSelected).OrderBy(g => g.SequenceNumber).ToList())
                {
                    if (item.IsSelected)
                    {
                        if (item.ActionGroup == null)
                        {
                            item.ActionGroup = new TriggerActionGroup(item.DatabaseActionGroup.GlobalActionGroup_ID);
                        }

                        _procedure.SortedActionGroups.Add(sequenceNumber, item.ActionGroup);

                        if (!isCrossController)
                        {
                            isCrossController = item.ActionGroup.IsCrossController;

                            if (!isCrossController && !controllersFound.Contains(item.ControllerId))
                            {
                                controllersFound.Add(item.ControllerId);
                            }
                        }

                        sequenceNumber++;
                    }
                }
                // The same three rules as DetermineIfRequiresHostCommunication, applied to the
                // groups just stored, decide whether the procedure is cross-controller.
                if (!isCrossController && controllersFound.Count > 1)
                {
                    isCrossController = true;
                }
                if (!isCrossController && _procedure.SortedActionGroups.Count > MAX_ACTION_GROUPS_FOR_CONTROLLER)
                {
                    isCrossController = true;
                }
                _procedure.IsCrossController = isCrossController;

                // A cross-controller procedure has no owning controller or index. Otherwise it
                // takes the single controller found, and IsValidProcedureIndex then sets its
                // index.
                if (_procedure.IsCrossController)
                {
                    _procedure.ControllerId = -1;
                    _procedure.MercuryIndex = -1;
                }
                else if (controllersFound.Count > 0)
                {
                    _procedure.ControllerId = controllersFound[0];
                }

                // A procedure that is not cross-controller must get a valid index, or the user
                // must accept host communication. If the user declines, Finish stops here and
                // nothing is saved.
                if (_procedure.IsCrossController || (!_procedure.IsCrossController && this.IsValidProcedureIndex()))
                {
                    // This recomputes the cross-controller state from the selected list items, not
                    // from _procedure.IsCrossController. It also refreshes the warning label
                    // before any confirmation dialog.
                    if (this.DetermineIfRequiresHostCommunication())
                    {
                        UserPreferencesManager preferences = TelmeVan.Access.Common.UserPreferencesManager.Instance();

                        // The confirmation dialog appears only when the user's preferences ask for
                        // it. Any result other than true leaves the wizard open and unsaved.
                        if(preferences.HasCrossControllerProceduresConfirmation)
                        { 
                           ConfirmCrossControllerDialogWindow confirmWindow = new ConfirmCrossControllerDialogWindow(ConfirmCrossControllerDialogWindow.CrossControllerConfirmationType.Procedures);
                           bool? result = confirmWindow.ShowDialog();

                           if (result != true)
                           {
                               return;
                           }
                        }
                    }

                    // The permissions tab is visible only to security administrators (see Loaded).
                    // Security is saved only when that tab was loaded.
                    if (_tabPermissions.Visibility == System.Windows.Visibility.Visible)
                    {
                        _permissionsControl.SaveSecurity();
                    }

                    this._procedure.Update();

                    // Detaching the Closing handler first stops the window-closing path from
                    // raising a second, null Return.
                    _hostingWindow.Closing -= _hostingWindow_Closing;
                    this.OnReturn(new ReturnEventArgs<TriggerProcedure>(_procedure));
                }
            }
        }

        /// <summary>
        /// Handles the Click event of the _buttonCancel control, quits the wizard.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void _buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            // Unsubscribed for the same reason as in Finish, so only one Return is raised.
            _hostingWindow.Closing -= _hostingWindow_Closing;

            this.OnReturn(new ReturnEventArgs<TriggerProcedure>(null));
        }

        private void _hostingWindow_Closing(object sender, CancelEventArgs e)
        {
            // The window close is cancelled and a null Return is raised instead. The wizard ends
            // the same way as with Cancel, and the page's caller decides what happens to the
            // window.
            e.Cancel = true;
            _hostingWindow.Closing -= _hostingWindow_Closing;

            this.OnReturn(new ReturnEventArgs<TriggerProcedure>(null));
        }

        /// <summary>
        /// Handles the Loaded event of the ProcedureWizardPageFunction control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void ProcedureWizardPageFunction_Loaded(object sender, RoutedEventArgs e)
        {
            //Get a reference to the Window containing this Control at runtime
            _hostingWindow = this.TryFindParent<Window>();
            // The window title is set here and not in the constructor, because the hosting window
            // is only reachable once the page is in the visual tree.
            _hostingWindow.Title = ResUI.Procedure_Wizard;

            // Loaded can fire many times. Removing the handler before adding it keeps exactly one
            // subscription.
            _hostingWindow.Closing -= _hostingWindow_Closing;
            _hostingWindow.Closing += _hostingWindow_Closing;
            
            // The navigation service is taken once and reused to navigate to the child wizards.
            if (this._navigationService == null)
            {
                this._navigationService = NavigationService.GetNavigationService(this);
            }
            #region Security

            // Refreshed on every Loaded, so the breadcrumb is correct again after returning from a
            // child wizard.
            _breadcrumbControl.Update(_breadcrumbPositions, TriggerStartingPosition.Procedure);

            #endregion Security

            if (!this._initialLoadComplete)
            {
                // Only security administrators see the permissions tab and have the procedure's
                // security loaded into it.
                if (System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
                {
                    _tabPermissions.Visibility = System.Windows.Visibility.Visible;
                    _permissionsControl.LoadSecurity(_procedure);
                }
                else
                {
                    _tabPermissions.Visibility = System.Windows.Visibility.Hidden;
                }          

                // Controller nodes are matched by a UI_ID equal to the SCP type's full name.
                this._allControllerNodes = (from nodes in _context.Nodes
                                                where nodes.UI_ID == typeof(TelmeVan.AccessUI.SCP).ToString()
                                                select nodes).ToList();

                // Link rows that say which action groups this procedure already uses, and at which
                // position.
                List<TelmeVan.Premisys.GlobalProcedureActionGroup> procedureActionGroups = (from actionGroups in _context.GlobalProcedureActionGroups where actionGroups.GlobalProcedure_ID == this._procedure.ProcedureId select actionGroups).ToList();

                // Joins each action group to its node with the same id. System-generated nodes are
                // included only when the ShowSystemGeneratedNodes setting is true; when it is
                // false, the second condition reduces to IsSystemGenerated == false.
                var actionGroupsAndNode = (from actionGroups in _context.GlobalActionGroups
                                           join node in _context.Nodes
                                           on actionGroups.GlobalActionGroup_ID equals node.Node_ID
                                           where node.UI_ID == typeof(TelmeVan.AccessUI.Objects.Global.TriggerActionGroup).FullName &&
                                           (node.IsSystemGenerated == false ||
                                           node.IsSystemGenerated == AppContext.One.Settings.ShowSystemGeneratedNodes)
                                           select new { ActionGroup = actionGroups, Node = node }).ToList(); ;

                foreach (var actionGroupCurrent in actionGroupsAndNode)
                {
                    // A group counts as selected when this procedure has a link row for it. Its
                    // ActionPrefixValue becomes the list item's position; unselected groups keep
                    // -1.
                    var actionGroup = from selectedActionGroup in procedureActionGroups
                                      where selectedActionGroup.GlobalActionGroup_ID == actionGroupCurrent.ActionGroup.GlobalActionGroup_ID
                                      select selectedActionGroup;

                    short position = -1;
                    bool isSelected = actionGroup.Any();

                    if (isSelected)
                    {
                        position = actionGroup.First().ActionPrefixValue;
                    }

                    short controllerId = -1;
                    string controller = "Multiple";
                    // A group with no ScpId is passed as controller -1 to the helper.
                    GlobalTriggerHelper.GetControllerIdAndName(_context, _allControllerNodes, actionGroupCurrent.ActionGroup.ScpId.HasValue ? actionGroupCurrent.ActionGroup.ScpId.Value : (short)-1, out controllerId, out controller);

                    this._allActionGroups.Add(new ActionGroupListItem(isSelected, controllerId, controller, position, actionGroupCurrent.ActionGroup, actionGroupCurrent.Node));
                }

                this._listViewActionGroups.ItemsSource = this._allActionGroups;
                this._textBoxName.Text = _procedure.Name;
                this._textBoxDescription.Text = this._procedure.Description;

                // The warning label starts from the saved procedure's flag. Later changes
                // recompute it from the list.
                if (_procedure.IsCrossController)
                {
                    _labelRequiresHostCommunication.Visibility = System.Windows.Visibility.Visible;
                }
                else
                {
                   _labelRequiresHostCommunication.Visibility = System.Windows.Visibility.Hidden;
                }

                this._initialLoadComplete = true;
            }
            // System generated procedures can never be finished. This runs on every Loaded, so it
            // repeats the permission check made in the constructor.
            this._buttonFinish.IsEnabled = !_procedure.IsSystemGenerated && GroupSecurity.UserHasObjectPermission(this._procedure.MapGroupIdToSecurity, AccessPermissionType.Add);
        }

        /// <summary>
        /// Handles the Checked event of the CheckBox control.  When items are checked
        /// they are given a sequence number.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void CheckBox_Checked(object sender, RoutedEventArgs e)
        {
            // The checkbox's DataContext is the list row, so the item is found without searching
            // _allActionGroups.
            ActionGroupListItem item = (ActionGroupListItem)((System.Windows.Controls.CheckBox)e.Source).DataContext;

            // At this point the count already includes the box just checked. When that total
            // exceeds LinkNodeManager.MaxActionGroups, the check is undone and a message is shown.
            if (_allActionGroups.FindAll(delegate (ActionGroupListItem selected) { return selected.IsSelected; }).Count > LinkNodeManager.MaxActionGroups)
            {
                item.IsSelected = false;
                MessageBox.Show(ResUI.This_would_exceed_the_number_of_action_groups_able_to_be_held_by_this_procedure_, ResUI.Limit_Exceeded, MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
            }
            else
            {
                // The newly checked item goes last. With three selected including this one, it
                // gets sequence number 2.
                item.SequenceNumber = Convert.ToInt16(_allActionGroups.FindAll(delegate(ActionGroupListItem selected) { return selected.IsSelected; }).Count -1);
            }

            // Checking a box can only add a cross-controller reason, so the label is rechecked
            // only while it is hidden.
            if (_labelRequiresHostCommunication.Visibility == System.Windows.Visibility.Hidden)
            {
                DetermineIfRequiresHostCommunication();
            }
            // Items.Refresh redraws the rows so the changed sequence numbers show.
            _listViewActionGroups.Items.Refresh();
        }

        /// <summary>
        /// Handles the Unchecked event of the CheckBox control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void CheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            ActionGroupListItem item = (ActionGroupListItem)((System.Windows.Controls.CheckBox)e.Source).DataContext;

            // Setting -1 before the re-sort removes this item from the numbering. The remaining
            // selected items are then renumbered 0..n-1 in their old order. For example,
            // unchecking the item at 1 out of 0, 1, 2, 3 turns the remaining 0, 2, 3 into 0, 1, 2.
            item.SequenceNumber = -1;
            List<ActionGroupListItem> selectedItems = _allActionGroups.Where(delegate(ActionGroupListItem procedureItem) { return procedureItem.IsSelected; }).OrderBy<ActionGroupListItem, short>(delegate (ActionGroupListItem procedureItem) { return procedureItem.SequenceNumber; }).ToList();
            for(short i = 0; i < selectedItems.Count; i++)
            {
                selectedItems[i].SequenceNumber = i;
            }

            // Unchecking can only remove a cross-controller reason, so the label is rechecked only
            // while it is shown.
            if (_labelRequiresHostCommunication.Visibility == System.Windows.Visibility.Visible)
            {
                DetermineIfRequiresHostCommunication();
            }
            _listViewActionGroups.Items.Refresh();
        }

        /// <summary>
        /// Handles the SearchLostFocus event of the _searchControl control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void _searchControl_SearchLostFocus(object sender, RoutedEventArgs e)
        {
            // Leaving the search box drops the filter, so the full list is shown again even if
            // search text remains.
            this._listViewActionGroups.Items.Filter = null;
            this._listViewActionGroups.Items.Refresh();
        }

        /// <summary>
        /// Handles the SearchTextChanged event of the _searchControl control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Controls.TextChangedEventArgs"/> instance containing the event data.</param>
        private void _searchControl_SearchTextChanged(object sender, TextChangedEventArgs e)
        {
            if (_searchControl.ControlText.Length == 0)
            {
                this._listViewActionGroups.Items.Filter = null;
                this._listViewActionGroups.Items.Refresh();
            }
            else
            {
                // Both sides are upper-cased, so the match ignores case. A row is shown when its
                // controller name or its node name contains the text.
                string filterString = _searchControl.ControlText.ToUpper();
                this._listViewActionGroups.Items.Filter = delegate(object item)
                {
                    ActionGroupListItem actionGroupListItem = (ActionGroupListItem)item;
                    return actionGroupListItem.Controller.ToUpper().Contains(filterString) || actionGroupListItem.DatabaseNode.Name.ToUpper().Contains(filterString);
                };
            }
            this._listViewActionGroups.Items.Refresh();
        }

        /// <summary>
        /// Handles the Click event of the Hyperlink control.  When the Hyperlink
        /// is clicked, a new ActionGroupWizard is created using the selected
        /// action group.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void Hyperlink_Click(object sender, RoutedEventArgs e)
        {
            // The hyperlink's DataContext is the clicked row. It is remembered for
            // EditActionGroupWizard_Return.
            this._currentEditingItem = (ActionGroupListItem)(((System.Windows.Documents.Hyperlink)e.Source).DataContext);

            if (_currentEditingItem.ActionGroup == null)
            {
                // As in DetermineIfRequiresHostCommunication, the TriggerActionGroup is created on
                // first use from the database id and kept on the item.
                _currentEditingItem.ActionGroup = new TriggerActionGroup((short)_currentEditingItem.DatabaseActionGroup.GlobalActionGroup_ID);
            }

            TriggerActionGroup actionGroup = _currentEditingItem.ActionGroup;
            // The edit wizard opens only when the action group's component permission check
            // passes; otherwise the user gets a permission message.
            if (actionGroup.UserHasComponentPermission(AccessPermissionType.None))
            {
                // The final false opens the existing group for editing rather than as a new one.
                ActionGroupWizardPageFunction actionWizard = new ActionGroupWizardPageFunction(this._globalTriggerCollection, actionGroup, this._breadcrumbPositions, this._imageList, false);
                actionWizard.Return += new ReturnEventHandler<TriggerActionGroup>(EditActionGroupWizard_Return);
                this._navigationService.Navigate(actionWizard);
            }
            else
            {
                MessageBox.Show(TelmeVan.Access.Common.ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_, TelmeVan.Access.Common.ResUI.Permission_Error, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        /// <summary>
        /// Event handler for the trigger action group wizard, catches the return event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void EditActionGroupWizard_Return(object sender, ReturnEventArgs<TriggerActionGroup> e)
        {
            if(e != null && e.Result != null)
            { 
                // The returned group's changes are merged and its link node refreshed, so the
                // caller's tree shows the edited name and description.
                TriggerActionGroup returnedActionGroup = e.Result;

                this._procedure.ChangeResult.MergeChangeResult(returnedActionGroup.ChangeResult);

                // Finds the link node that holds the trigger action group collection among the
                // global trigger collection's children.
                LinkNode linkNodeCollection = LinkNodeManager.GetLinkNodeCollectionFromChildren<TriggerActionGroupCollection>(this._globalTriggerCollection.Link);

                // Update the matching link node with the name, description and
                // modification time of the returned action group.
                if (linkNodeCollection.Children.Count > 0)
                {
                    foreach (LinkNode linkNodeChild in linkNodeCollection.Children)
                    {
                        if (linkNodeChild.Id == returnedActionGroup.ActionGroupId)
                        {
                            linkNodeChild.Name = returnedActionGroup.Name;
                            linkNodeChild.Description = returnedActionGroup.Description;
                            linkNodeChild.ModifiedDateTime = returnedActionGroup.Modified_TimeStamp;
                            break;
                        }
                    }
                }

                short controllerId = -1;
                string controller = TelmeVan.AccessUI.Properties.Resources.Multiple;
                // The controller is looked up again, because the edit may have moved the group to
                // another controller or made it cross-controller.
                GlobalTriggerHelper.GetControllerIdAndName(_context, _allControllerNodes, returnedActionGroup.ControllerId, out controllerId, out controller);

                // The row takes over the returned group and then refreshes its own displayed info
                // from it.
                _currentEditingItem.ActionGroup = returnedActionGroup;
                _currentEditingItem.UpdateInfoFromActionGroup();
                _currentEditingItem.ControllerId = controllerId;
                _currentEditingItem.Controller = controller;

                this._listViewActionGroups.Items.Refresh();
                // Called without the visibility check the checkbox handlers use, because an edit
                // can either add or remove a cross-controller reason.
                this.DetermineIfRequiresHostCommunication();
            }
        }

        /// <summary>
        /// Handles the Click event of the GridViewColumnHeader control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        [Localizable(false)]
        private void GridViewColumnHeader_Click(object sender, RoutedEventArgs e)
        {
            // Only clicks that come from a column header itself are handled.
            if (e.OriginalSource is GridViewColumnHeader)
            {
                ListSortDirection sortDirection = ListSortDirection.Ascending;
                GridViewColumnHeader columnHeader = (GridViewColumnHeader)e.OriginalSource;

                // Clicking the header already sorted flips the direction. Any other header starts
                // ascending.
                if (columnHeader == _lastSortHeader)
                {
                    if (_lastSortDirection == ListSortDirection.Ascending)
                    {
                        sortDirection = ListSortDirection.Descending;
                    }
                    else
                    {
                        sortDirection = ListSortDirection.Ascending;
                    }
                }

                string sortColumn = string.Empty;
                // Headers are told apart by their displayed resource text and mapped to a binding
                // path. Headers other than Controller and Name leave the current sort and arrows
                // unchanged.
                if (columnHeader.Content?.ToString() == TelmeVan.AccessUI.Properties.Resources.Controller)
                {
                    sortColumn = "Controller";
                }
                else if (columnHeader.Content?.ToString() == TelmeVan.AccessUI.Properties.Resources.Name)
                {
                    sortColumn = "DatabaseNode.Name";
                }

                if (sortColumn != string.Empty)
                {
                    // Clearing first makes the list sort by only the clicked column.
                    this._listViewActionGroups.Items.SortDescriptions.Clear();
                    this._listViewActionGroups.Items.SortDescriptions.Add(new SortDescription(sortColumn, sortDirection));
                    this._listViewActionGroups.Items.Refresh();
                    
                    if (sortDirection == ListSortDirection.Ascending)
                    {
                        columnHeader.Column.HeaderTemplate = this._listViewActionGroups.Resources["HeaderTemplateArrowUp"] as DataTemplate;
                    }
                    else
                    {
                        columnHeader.Column.HeaderTemplate = this._listViewActionGroups.Resources["HeaderTemplateArrowDown"] as DataTemplate;
                    }

                    // The arrow is removed from the previously sorted header, so only one column
                    // shows a sort arrow.
                    if (_lastSortHeader != null && _lastSortHeader != columnHeader)
                    {
                        _lastSortHeader.Column.HeaderTemplate = null;
                    }
                    // Remembered so the next click on the same header can flip the direction.
                    _lastSortHeader = columnHeader;
                    _lastSortDirection = sortDirection;
                }
            }
        }

        #endregion Event Handlers
    }
}
