using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.CrossCutting.Domain;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Data;
using System.Windows.Forms;
using MessageBox = System.Windows.MessageBox;

namespace TelmeVan.AccessUI.Wizards
{
    public partial class TriggerWizardPageFunction
    {
        #region Event handlers

        /// <summary>
        /// Handle event when the user checks or unchecks a TransactionCode checkbox
        /// </summary>
        /// <param name="sender">The TransactionCodeSelector that fired the event.</param>
        /// <param name="isChecked">True, if the TransactionCodeSelector is now checked.</param>
        private void HandleTransactionCodeCheckChangedEvent(object sender, bool isChecked, TransactionCodeSelector selector)
        {
            // Only Monitor and Input have code-dependent filter tabs. Any other transaction type
            // leaves the tabs as RefreshFilterExtendedTabItems set them.
            switch ((MercurySCPTransType)this._comboBoxTransactionType.SelectedValue)
            {
                case MercurySCPTransType.Monitor:
                    // Code 3 for Monitor drives the general change-of-state tab, not the door
                    // variant used by Input.
                    if (selector.TransactionCode == 3) //Status Change
                    {
                        this._tabItemFilterExtendedChangeOfState.Visibility = isChecked ? Visibility.Visible : Visibility.Collapsed;
                    }

                    break;
                case MercurySCPTransType.Input:
                    {
                        if (selector.TransactionCode == 3)
                        //if the transaction is 'Change of state', allow secure or alarm as an optional filter
                        {
                            //find the index
                            var index = this._listViewTransactionCodes.Items.IndexOf(selector);

                            //based on the index, find the 'Alarm' checkbox
                            var alarm = (TransactionCodeSelector)this._listViewTransactionCodes.Items[index + 1];

                            // On uncheck, the door tab is hidden only when the partner code is
                            // also unchecked. Change of State and Alarm share one tab, so
                            // unchecking one must not hide the filter the other still uses.
                            if (!isChecked)
                            {
                                if (!alarm.IsSelected)
                                {
                                    this._tabItemFilterExtendedChangeOfStateDoor.Visibility = Visibility.Collapsed;
                                }
                            }
                            else
                            {
                                //disable the alarm checkbox (so it can't do both)
                                alarm.IsSelected = false;

                                //display the tab
                                this._tabItemFilterExtendedChangeOfStateDoor.Visibility = Visibility.Visible;

                                //display the 'Secure' options
                                this._labelSecure.Visibility = Visibility.Visible;
                                this._comboBoxSecure.Visibility = Visibility.Visible;

                                //hide the 'Alarm' options
                                this._labelAlarm.Visibility = Visibility.Collapsed;
                                this._comboBoxAlarm.Visibility = Visibility.Collapsed;
                            }
                        }
                        else if (selector.TransactionCode == 4)
                        //if the transaction is 'Alarm', allow secure or alarm as an optional filter
                        {
                            //find the index
                            var index = this._listViewTransactionCodes.Items.IndexOf(selector);

                            //based on the index, find the 'Change of state' checkbox
                            var changeOfState = (TransactionCodeSelector)this._listViewTransactionCodes.Items[index - 1];

                            if (!isChecked)
                            {
                                if (!changeOfState.IsSelected)
                                {
                                    this._tabItemFilterExtendedChangeOfStateDoor.Visibility = Visibility.Collapsed;
                                }
                            }
                            else
                            {
                                //disable the change of state checkbox (so it can't do both)
                                changeOfState.IsSelected = false;

                                //display the tab
                                this._tabItemFilterExtendedChangeOfStateDoor.Visibility = Visibility.Visible;

                                //hide the 'Secure' options
                                this._labelSecure.Visibility = Visibility.Collapsed;
                                this._comboBoxSecure.Visibility = Visibility.Collapsed;

                                //display the 'Alarm' options
                                this._labelAlarm.Visibility = Visibility.Visible;
                                this._comboBoxAlarm.Visibility = Visibility.Visible;
                            }
                        }

                        //refersh the items, and to make sure they were updated correctly
                        this._listViewTransactionCodes.Items.Refresh();

                    }
            break;
            }
        }

        /// <summary>
        /// Refreshes the visibility of the tab items on the 'Filter Extended' tab
        /// </summary>
        /// <param name="fromLoading">determines if the tab was refreshed from the loading method or not</param>
        private void RefreshFilterExtendedTabItems(bool fromLoading)
        {
            //hide all tabs
            this._tabItemFilterExtendedUserLevels.Visibility = Visibility.Collapsed;
            // Every filter tab starts collapsed, so a tab from an earlier transaction type never
            // stays visible. The switch below then turns on at most one of them.
            this._tabItemFilterExtendedUserCommand.Visibility = Visibility.Collapsed;
            this._tabItemFilterExtendedChangeOfState.Visibility = Visibility.Collapsed;
            this._tabItemFilterExtendedChangeOfStateDoor.Visibility = Visibility.Collapsed;

            var transType = (MercurySCPTransType)this._comboBoxTransactionType.SelectedValue;
            switch (transType)
            {
                case MercurySCPTransType.AccessGranted:
                case MercurySCPTransType.AccessDenied:
                    //show the tab
                    this._tabItemFilterExtendedUserLevels.Visibility = Visibility.Visible;

                    //load the LoadCardIdSpecificInformation method
                    this.LoadCardIdSpecificInformation(fromLoading);
                    break;
                case MercurySCPTransType.UserCommands:
                    //show the tab
                    this._tabItemFilterExtendedUserCommand.Visibility = Visibility.Visible;
                    break;
                case MercurySCPTransType.Monitor:
                    //check the Tran Code list to see if 'Door Status Change' is enabled, and if it is, display the tab
                    foreach (TransactionCodeSelector selector in this._listViewTransactionCodes.Items)
                    {
                        // The loop stops at the first selector with code 3, whether or not it is
                        // selected. Under Monitor only that code controls the tab.
                        if (selector.TransactionCode == 3)
                        {
                            if (selector.IsSelected) //Status Change
                            {
                                this._tabItemFilterExtendedChangeOfState.Visibility = Visibility.Visible;
                            }
                            break;
                        }
                    }

                    break;
                case MercurySCPTransType.Input:
                    {
                        var displayTab = false;

                        foreach (TransactionCodeSelector selector in this._listViewTransactionCodes.Items)
                        {
                            if (selector.TransactionCode == 3) //Change of State 
                            {
                                // An unchecked Change of State does not end the loop. Scanning
                                // goes on so that a checked Alarm (code 4) further down can still
                                // show the tab with the Alarm options.
                                if (!selector.IsSelected)
                                {
                                    continue;
                                }

                                displayTab = true;

                                //display the 'Secure' options
                                this._labelSecure.Visibility = Visibility.Visible;
                                this._comboBoxSecure.Visibility = Visibility.Visible;

                                //hide the 'Alarm' options
                                this._labelAlarm.Visibility = Visibility.Collapsed;
                                this._comboBoxAlarm.Visibility = Visibility.Collapsed;
                                // If both codes were somehow checked, the first one found wins,
                                // and with the usual list order that is Change of State. The check
                                // handler above keeps the two codes mutually exclusive.
                                break;
                            }
                            if (selector.TransactionCode == 4 && //Alarm
                                selector.IsSelected)
                            {
                                displayTab = true;

                                //hide the 'Secure' options
                                this._labelSecure.Visibility = Visibility.Collapsed;
                                this._comboBoxSecure.Visibility = Visibility.Collapsed;

                                //display the 'Alarm' options
                                this._labelAlarm.Visibility = Visibility.Visible;
                                this._comboBoxAlarm.Visibility = Visibility.Visible;
                                break;
                            }
                        }
                        //display the tab
                        if (displayTab)
                        {
                            this._tabItemFilterExtendedChangeOfStateDoor.Visibility = Visibility.Visible;
                        }
                    }
                    break;
            }

            //select the Transaction Codes tab
            this._tabControlTransactionCodes.SelectedItem = this._tabItemTransactionCodes;
        }

        /// <summary>
        /// Handles the user level check changed
        /// </summary>
        private void HandleUserLevelCheckChanged()
        {
            // IsChecked is a nullable bool, and the indeterminate state (null) counts as disabled
            // here.
            var isEnabled = this._checkBoxEnableUserLevel.IsChecked.HasValue && this._checkBoxEnableUserLevel.IsChecked.Value;

            //enable/disable the 'User Level' control
            this._hostNumericUpDown.IsEnabled = isEnabled;

            //enable/disable the 'User Level Type' control
            this._comboBoxUserLevels.IsEnabled = isEnabled;

            if (!isEnabled)
            {
                // When disabled, the level is reset to its minimum and the type to the first
                // entry, so stale values are not carried into the trigger.
                this._numericUpDownUserLevelHost.Value = this._numericUpDownUserLevelHost.Minimum;
                this._comboBoxUserLevels.SelectedIndex = 0;
            }
        }

        #endregion

        #region Helper methods

        /// <summary>
        /// Generates the transaction code map from selected transaction codes.
        /// </summary>
        private long GenerateCodeMapFromSelectedTransactionCodes()
        {
            long map = 0;

            try
            {
                foreach (TransactionCodeSelector selector in this._listViewTransactionCodes.Items)
                {
                    if (selector.IsSelected)
                    {
                        // Each selector adds its own map bits. The plain sum equals a bitwise OR
                        // only while every TransactionCodeMap is a distinct single bit. For
                        // example, codes with maps 4 and 8 give 12; a repeated or overlapping
                        // value would carry into other bits instead.
                        map += selector.TransactionCodeMap;
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure part-way through is reported through the exception handler, and the
                // map collected up to that point is still returned, so the result can be partial.
                AppContext.One.ExHandler.Handle(ex);
            }
            return map;
        }

        /// <summary>
        /// Determines whether the instance of this class has data that has been provided into satisfactory values
        /// for the end-user's intentions, or if additional data (input) needs to be provided before proceeding.
        /// </summary>
        /// <returns>
        /// Boolean value indicating whether or not all required data has been inputted before the proceeding.
        /// </returns>
        private bool IsValid()
        {
            var isValid = true;

            //make sure the source item is not null
            if (this._comboBoxSourceId.SelectedItem == null)
            {
                MessageBox.Show(TelmeVan.Access.Common.ResUI.A_source_item_must_be_selected_to_create_a_trigger_,
                                TelmeVan.Access.Common.ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Error);
                isValid = false;
            }

            //make sure the time zone is not null
            else if (this._comboBoxTimes.SelectedItem == null)
            {
                MessageBox.Show(TelmeVan.Access.Common.ResUI.A_time_zone_must_be_specified_to_create_a_trigger_,
                                TelmeVan.Access.Common.ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Error);
                isValid = false;
            }

            else
            {
                // The checks run in order and stop at the first failure, so the user sees only one
                // message at a time. The keypad check applies only when TransactionType_ID is 11.
                var selectedTransactionType = (TransactionType)this._comboBoxTransactionType.SelectedItem;
                if (selectedTransactionType.TransactionType_ID == 11) //user commands
                {
                    int temp;
                    // Digits are checked by parsing them as an int. Empty text fails, a leading
                    // sign passes, and a digit string too long for an int is rejected even though
                    // it is all numeric.
                    if (!int.TryParse(this._textBoxKeypadDigits.Text.Trim(), out temp))
                    {
                        MessageBox.Show(TelmeVan.Access.Common.ResUI.The_keypad_digits_must_all_be_numeric_, TelmeVan.Access.Common.ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Error);
                        isValid = false;
                    }
                }
            }


            return isValid;
        }
        private bool IsValidTriggerIndex()
        {
            short mercIdx;
            var isValidTriggerIndex = GlobalTriggerHelper.IsValidTriggerIndex(this._context, _trigger.ControllerId, _trigger.TriggerId, out mercIdx);
            if (!isValidTriggerIndex)
            {
                // {0} in the resource text is filled with a newline.
                var message = string.Format(TelmeVan.Access.Common.ResUI.There_are_too_many_triggers_associated_with_the_specified_controller___This_trigger_will_require_host_communication__0__0_Do_you_still_want_to_create_this_trigger_, Environment.NewLine);
                // Answering Yes keeps the result false but turns the trigger into a
                // cross-controller one. ControllerId and MercuryIndex are set to -1, so no
                // controller slot is used, and the trigger is handled through host communication.
                if (MessageBoxResult.Yes == MessageBox.Show(message, TelmeVan.Access.Common.ResUI.Warning, MessageBoxButton.YesNo, MessageBoxImage.Exclamation))
                {
                    this._trigger.IsCrossController = true;
                    this._trigger.ControllerId = -1;
                    this._trigger.MercuryIndex = -1;
                }
                else
                {
                    // Assigning false again leaves the result unchanged. The difference between
                    // Yes and No is only in how the trigger is changed.
                    isValidTriggerIndex = false;
                }
            }
            else
            {
                // The slot index found by the helper is stored only when a slot is free on the
                // controller.
                this._trigger.MercuryIndex = mercIdx;
            }
            return isValidTriggerIndex;
        }

        private void DetermineIfRequiresHostCommunication()
        {
            if (this._comboBoxSourceId.SelectedItem != null)
            {
                var selectedNode = (Node)this._comboBoxSourceId.SelectedItem;
                var selectedSourceTypeId =
                    Convert.ToInt16(this._comboBoxSourceTypes.SelectedValue);

                DetermineIfRequiresHostCommunication(selectedSourceTypeId, selectedNode.NameSpace_ID,selectedNode.Node_ID);
            }
            else
            {
                // With no source item selected, host communication can't be judged, so the warning
                // label is hidden. Hidden keeps its layout space, unlike Collapsed.
                this._labelCrossController.Visibility = Visibility.Hidden;
            }
        }

        private void DetermineIfRequiresHostCommunication(short sourceType, short namespaceId, short nodeId)
        {
            var visibility = Visibility.Hidden;
            switch ((MercurySCPTransSrcType)sourceType)
            {
                // For the Any source, automatic controller selection always shows the
                // host-communication warning. In manual mode the warning shows only when more than
                // one controller is checked.
                case MercurySCPTransSrcType.Any:
                    //determine if the 'Automatic' mode is checked
                    if (this._radioButtonAutomaticMode.IsChecked != null && this._radioButtonAutomaticMode.IsChecked.Value)
                    {
                        visibility = Visibility.Visible;
                        break;
                    }

                        //only displays the label if more than 1 controller is checked
                    if (_allControllers.FindAll(controllers => controllers.IsSelected).Count > 1)
                    {
                        visibility = Visibility.Visible;
                    }
                    break;
                default:
                    var isGlobal = GlobalTriggerHelper.IsGlobal(_context,namespaceId, nodeId);
                    var triggeringPointsControllerIds = GlobalTriggerHelper.GetTriggeringPointControllerIds(_context, isGlobal,sourceType, namespaceId, nodeId);
                    // Host relay is flagged when the source is global or does not map to exactly
                    // one controller. Zero controllers also shows the warning.
                    if (triggeringPointsControllerIds.Count != 1 || isGlobal)
                    {
                        visibility = Visibility.Visible;
                        
                    }
                    break;
            }
            this._labelCrossController.Visibility = visibility;
        }

        /// <summary>
        /// Create a new time zone by calling the 
        /// TimeZone 'PropertiesDialog'
        /// </summary>
        /// <returns>A string that represents the newly created time zone.</returns>
        private string CreateTimeZone()
        {
            var accessBoCollection = _assetCollection.TimeZones;
            var name = string.Empty;

            try
            {
                var accessBo = (AccessBO)accessBoCollection.AddChild();

                if (accessBo != null)
                {

                    // The Abort value is overwritten right away. Only Cancel discards the new time
                    // zone; any other result keeps it.
                    var result = DialogResult.Abort;


                    result = accessBo.PropertiesDialog(this._imageList, true);

                    if (result == DialogResult.Cancel)
                    {
                        // The child is taken out of the collection before Delete, so the cancelled
                        // time zone is not left behind in the collection.
                        accessBoCollection.RemoveChild(accessBo);
                        accessBo.Delete();
                    }
                    else
                    {
                        name = accessBo.Name.ToString();
                        MessageBox.Show(ResUI.TimeZoneCreatedDownloadMsg, ResUI.TimeZoneCreation, MessageBoxButton.OK);
                        // The time lists are reloaded with the new name so it can be selected at
                        // once. The source list is reloaded too, but only when time zones are
                        // themselves the source type.
                        LoadTimeSelections(name);

                        if (this._comboBoxSourceTypes.Text == TelmeVan.Access.Common.ResUI.Time_Zone)
                        {
                            LoadSourceItemsWithTimeZones();
                        }

                    }

                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    // Rethrow only when the handler asks for it; otherwise the error is swallowed
                    // and an empty name is returned.
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Other failures are wrapped so the handler sees an add-child failure, with the
                // original exception kept as the inner exception.
                var iddbvException = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);

                if (AppContext.One.ExHandler.Handle(iddbvException))
                {
                    throw iddbvException;
                }
            }
            return name;
        }

        /// <summary>
        /// Refresh the AssetCollection in the ConfigHW instance 
        /// in case of any new time zone creation
        /// </summary>
        private void RefreshAssetCollection()
        {
            // The asset collection comes from the open ConfigHW form, if there is one. With no
            // such form, the collection passed in earlier stays in use.
            var default_config_hw = System.Windows.Forms.Application.OpenForms.OfType<ConfigHW>().FirstOrDefault();

            if (default_config_hw != null)
            {
                default_config_hw.RefreshAssetCollection();
                this._assetCollection = default_config_hw.AssetCollection;
            }
        }

        /// <summary>
        /// Open the time zone dialog.
        /// </summary>
        /// <param name="currentTimeZoneName">Name of the current time zone.</param>
        /// <param name="timeZoneName">Timezone.</param>
        /// <returns><see cref="DialogResult"/>.</returns>
        private DialogResult OpenTimeZoneDialog(string currentTimeZoneName, out string timeZoneName)
        {
            //  Set the default return because if MODIFY fails we want CANCEL returned
            var result = DialogResult.Cancel;
            var tName = string.Empty;
            TimeZone timeZone = null;

            foreach (TimeZone tZone in this._assetCollection.TimeZones)
            {
                // Names are compared exactly and with case. The first match wins, and with no
                // match the dialog is not shown and Cancel is returned.
                if (tZone.Name != currentTimeZoneName) continue;
                timeZone = tZone;
                break;
            }

            if (timeZone != null)
            {
                result = timeZone.PropertiesDialog(this._imageList, false);
                if (result == DialogResult.OK)
                {
                    tName = timeZone.Name;
                }
            }

            timeZoneName = tName;
            return result;
        }

        /// <summary>
        /// Loads the source items with time zones.
        /// </summary>
        private void LoadSourceItemsWithTimeZones()
        {
            _queryTimeZone = LoadTimeZones();
            // The Any entry is added after loading, so it is rebuilt each time the list is
            // reloaded.
            _queryTimeZone = AppendTheAnyNode(_queryTimeZone);
            this._comboBoxSourceId.ItemsSource = _queryTimeZone;
        }

        /// <summary>
        /// Loads the source items with time zones.
        /// </summary>
        /// <param name="modifiedTimeZoneName">Name of the modified time zone.</param>
        private void LoadSourceItemsWithTimeZones(string modifiedTimeZoneName)
        {
            var currentTimeZone = (Node)this._comboBoxSourceId.SelectedItem;

            LoadSourceItemsWithTimeZones();

            if (!string.IsNullOrEmpty(modifiedTimeZoneName))
            {
                // The selection is cleared first, then restored by Node_ID, so the combo box picks
                // the rebuilt node object in place of the old instance. currentTimeZone must not
                // be null here.
                this._comboBoxSourceId.SelectedItem = null;
                this._comboBoxSourceId.SelectedValue = currentTimeZone.Node_ID;
            }
        }
        #endregion

        #region Event handlers

        private void TriggerWizardPageFunction_Loaded(object sender, RoutedEventArgs e)
        {
            this.RefreshAssetCollection();
            this._hostingWindow = this.TryFindParent<Window>();
            this._hostingWindow.Title = Access.Common.ResUI.Trigger_Wizard;
            //need this to hook up the cleanup only to the trigger wizard
            this._hostingWindow.Closing -= _hostingWindow_Closing;
            this._hostingWindow.Closing += _hostingWindow_Closing;
            if (this._navigationService == null)
            {
                this._navigationService = System.Windows.Navigation.NavigationService.GetNavigationService(this);
            }
            // Everything below runs only on the first load. Going back to this page must not
            // overwrite what the user has already entered.
            if (this._initialLoadComplete) return;
            if (System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
            {
                _tabPermissions.Visibility = Visibility.Visible;
                _permissionsControl.LoadSecurity(_trigger);
            }
            else
            {
                _tabPermissions.Visibility = Visibility.Collapsed;
            }

            this._textBoxName.Text = this._trigger.Name;
            this._textBoxDescription.Text = this._trigger.Description;
            var isEditing = !this._isNew;
            this.LoadTimeSelections();
            this.LoadSourceTypes();
            // The loads depend on each other in order: source ids and transaction types depend on
            // the selected source type, and codes also depend on the transaction type. The filter
            // tabs are set last, from the codes.
            this.LoadSourceIds(Convert.ToInt16(this._comboBoxSourceTypes.SelectedValue), isEditing);
            this.LoadTransactionTypes(Convert.ToInt16(this._comboBoxSourceTypes.SelectedValue), isEditing);
            this.LoadTransactionCodes(
                Convert.ToInt16(this._comboBoxSourceTypes.SelectedValue),
                Convert.ToInt16(this._comboBoxTransactionType.SelectedValue),
                isEditing);
            this.LoadFilterExtended();
            this._initialLoadComplete = true;
        }
        #endregion

        #region Page Navigation

        /// <summary>
        /// Handles the click event of the Next button, moving on to the
        /// trigger response page of the wizard.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void _buttonNext_Click(object sender, RoutedEventArgs e)
        {
            if (this.IsValid())
            {
                #region Set the Source Id

                // Source type 129 carries a Group in the source combo box rather than a Node, so
                // only group_id is stored and SourceNamespaceId is left as it was.
                if (this._comboBoxSourceTypes.SelectedIndex > -1 && ((TelmeVan.Premisys.TransactionSourceType)this._comboBoxSourceTypes.SelectedItem).SourceType_ID != 129)
                {

                    //if selecting "ANY" != 129 source or time zone
                    var selectedNode = (Node)this._comboBoxSourceId.SelectedItem;
                    this._trigger.SourceNamespaceId = selectedNode.NameSpace_ID;
                    this._trigger.SourceItemId = selectedNode.Node_ID;
                }
                else
                {
                    var groupNode = (Group)this._comboBoxSourceId.SelectedItem;
                    // group_id is narrowed to short, so a value outside the short range would
                    // wrap.
                    this._trigger.SourceItemId = (short)groupNode.group_id;
                }
                #endregion

                // Get the SourceType from the corresponding view control.
                this._trigger.SourceTypeId =
                    Convert.ToInt16(this._comboBoxSourceTypes.SelectedValue);

                //reset the 'IsControllerSelectionAutomatic' to Null, Any source type does not need them
                this._trigger.IsControllerSelectionAutomatic = null;

                var mercurySource = (MercurySCPTransSrcType)this._trigger.SourceTypeId;
                if (mercurySource == MercurySCPTransSrcType.Any)
                {
                    //save the checked controllers to the _trigger object
                    SaveControllerConfiguration(mercurySource);
                }

                //Push the TriggerResponseWizardPageFunction onto stack, pass it the data
                //we have gathered, and the reference to ImageList sent to this class instance
                //by calling code.
                var triggerResponseWizard =
                    new TriggerResponseWizardPageFunction(
                    this._globalTriggerCollection,
                      this._trigger,
                      this._imageList,
                      this._isNew
                    );

                // The return handler is attached before navigating, so the response page's result
                // makes its way back through this page.
                triggerResponseWizard.Return += this.triggerResponseWizard_Return;
                //At all times this member must provide the TriggerProperties back to the caller of this class.
                this._navigationService.Navigate(triggerResponseWizard);

            }
        }
        #endregion
    }
}
