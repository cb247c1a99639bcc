/*
 * Collects a trigger's settings in a wizard page and hands the saved trigger back to the caller
 * through the page-function return mechanism. Selection handlers cascade. A new source type
 * reloads source items, transaction types and transaction codes. A new source item sets up
 * controller selection and host-communication state. A new transaction type reloads its codes.
 * When the nested response wizard returns a trigger, the form's values are copied into it, its
 * controller binding is decided, type-specific arguments are packed, and it is saved and returned.
 * Each path that ends the page detaches the window-closing handler before calling OnReturn.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Navigation;
using System.Linq;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Wpf;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.Common;
using TelmeVan.Premisys;
using System.Collections;
using System.Windows.Media.Effects;
using TelmeVan.Access.Common;
using Trigger = TelmeVan.AccessUI.Objects.Global.Trigger;

namespace TelmeVan.AccessUI.Wizards
{
    /// <summary>
    /// Interaction logic for TriggerWizardPageFunction.xaml
    /// </summary>
    public partial class TriggerWizardPageFunction : PageFunction<Trigger>
    {
        #region Methods
        /// <summary>
        /// Handles the Return event of the TriggerResponseWizard.
        /// </summary>
        private void triggerResponseWizard_Return(object sender, ReturnEventArgs<Trigger> e)
        {
            // A null result from the response wizard means that wizard was abandoned, so this page
            // also returns null (the else branch below).
            if (e?.Result != null)
            {
                _trigger = e.Result;

                // All four arguments start at -1 because each transaction type below fills only
                // some of them. For example, Change sets at most Argument1, so Arguments 2 to 4
                // stay -1.
                _trigger.Argument1 = -1;
                _trigger.Argument2 = -1;
                _trigger.Argument3 = -1;
                _trigger.Argument4 = -1;

                _trigger.Name = _textBoxName.Text.Trim();
                _trigger.Description = _textBoxDescription.Text.Trim();

                // With no time selection, TimeId is stored as 0 rather than -1.
                if (_comboBoxTimes.SelectedValue != null)
                {
                    _trigger.TimeId = Convert.ToInt16(_comboBoxTimes.SelectedValue);
                }
                else
                {
                    _trigger.TimeId = 0;
                }

                _trigger.SourceTypeId = Convert.ToInt16(_comboBoxSourceTypes.SelectedValue);

                if (_comboBoxSourceId.SelectedItem != null)
                {
                    // A user-group source is a group, not a node, so it has no namespace and is
                    // bound to no controller.
                    if (_comboBoxSourceId.SelectedItem is TelmeVan.Premisys.Group)
                    {
                        var group = (TelmeVan.Premisys.Group)_comboBoxSourceId.SelectedItem;
                        _trigger.SourceItemId = (short)group.group_id;
                        _trigger.SourceNamespaceId = -1;
                        _trigger.ControllerId = -1;
                    }
                    else
                    {
                        // Any selected item that is not a Group is cast to Node, so the
                        // source-item combo must hold only Groups or Nodes.
                        var node = (TelmeVan.Premisys.Node)_comboBoxSourceId.SelectedItem;
                        _trigger.SourceNamespaceId = node.NameSpace_ID;
                        _trigger.SourceItemId = node.Node_ID;
                        // This is called only after the new source namespace and item have been
                        // stored on the trigger.
                        _trigger.ControllerId = _trigger.GetControllerIdOfTriggeringPoint();
                    }
                }
                else
                {
                    // With no source item, every source and controller field is cleared to -1,
                    // including MercuryIndex.
                    _trigger.SourceNamespaceId = -1;
                    _trigger.SourceItemId = -1;
                    _trigger.ControllerId = -1;
                    _trigger.MercuryIndex = -1;
                }

                _trigger.TransactionTypeId = Convert.ToInt16(_comboBoxTransactionType.SelectedValue);

                // CodeMap is set before the switch below because the Change case tests a bit of
                // it.
                _trigger.CodeMap = GenerateCodeMapFromSelectedTransactionCodes();

                // The trigger stays on one controller only when its own, its action group's and
                // its procedure's controller ids are all set and equal. For example, 5, 5 and 5
                // gives false. 5, 5 and -1, or 5, 6 and 5, gives true. A trigger with no action
                // group (id -1 or less) is always cross-controller.
                if (_trigger.ActionGroupId > -1)
                {
                    var actionGroup = new TriggerActionGroup(_trigger.ActionGroupId);
                    var procedure = new TriggerProcedure(_trigger.ProcedureId);
                    if (_trigger.ControllerId != -1 &&
                        actionGroup.ControllerId != -1 &&
                        procedure.ControllerId != -1 &&
                        _trigger.ControllerId == actionGroup.ControllerId &&
                        _trigger.ControllerId == procedure.ControllerId
                    )
                    {
                        _trigger.IsCrossController = false;
                    }
                    else
                    {
                        _trigger.IsCrossController = true;
                    }
                }
                else
                {
                    _trigger.IsCrossController = true;
                }

                // A cross-controller trigger is bound to no single controller, so both its
                // controller id and its MercuryIndex are cleared, whatever was found above.
                if (_trigger.IsCrossController)
                {
                    _trigger.ControllerId = -1;
                    _trigger.MercuryIndex = -1;
                }

                var assignmentType = (MercurySCPTransType)_trigger.TransactionTypeId;

                switch (assignmentType)
                {
                    case MercurySCPTransType.UserAccess:
                    case MercurySCPTransType.UserPasswordVerified:
                    case MercurySCPTransType.UserDurationTimeout:
                    case MercurySCPTransType.Use:
                        // A null (indeterminate) check state counts as unchecked. When checked,
                        // the numeric value is stored one lower, so a spin-box value of 3 becomes
                        // Argument1 = 2.
                        if (_checkBoxEnableUserLevel.IsChecked.HasValue)
                        {
                            if (_checkBoxEnableUserLevel.IsChecked.Value)
                            {
                                _trigger.Argument1 = Convert.ToInt16(_numericUpDownUserLevel.Value - 1);
                            }
                            else
                            {
                                _trigger.Argument1 = -1;
                            }
                        }
                        else
                        {
                            _trigger.Argument1 = -1;
                        }

                        // Joins user levels to their nodes by id, keeps only nodes whose UI_ID is
                        // the UserLevel type name, and orders them by node name, so each entry
                        // pairs a display name with its user-level id.
                        var userLevelTable = _context.UserLevels;
                        var nodeTable = _context.Nodes;
                        var userLevelNameList = userLevelTable.Join(nodeTable, userLevels => userLevels.UserLevel_ID, nodes => nodes.Node_ID,
                             (userLevels, nodes) => new { userLevels, nodes }).Where(
                             x => x.nodes.UI_ID == typeof(UserLevel).ToString()).OrderBy(x => x.nodes.Name)
                            .Select(x => new { Name = x.nodes.Name, UserLevel_ID = x.userLevels.UserLevel_ID });

                        // Argument2 is taken from the entry whose id equals the selected user
                        // level. If none matches, it stays at the -1 set above.
                        foreach (var userlevel in userLevelNameList)
                        {
                            if (userlevel.UserLevel_ID == Convert.ToInt16(_comboBoxUserLevels.SelectedValue))
                            {
                                short isLastOrFirst;

                                // NumberStyles.None accepts only plain digits. A level named "2"
                                // stores 2, while a level named "5", "+1" or "Guards" stores its
                                // UserLevel_ID instead.
                                if (short.TryParse(userlevel.Name, NumberStyles.None, CultureInfo.InvariantCulture, out isLastOrFirst))
                                {
                                    if (isLastOrFirst == 1 || isLastOrFirst == 2)
                                    {
                                        _trigger.Argument2 = isLastOrFirst;
                                    }
                                    else
                                    {
                                        _trigger.Argument2 = userlevel.UserLevel_ID;
                                    }
                                }
                                else
                                {
                                    _trigger.Argument2 = userlevel.UserLevel_ID;
                                }
                            }
                        }

                        // The floor is stored as the combo's position, not its value. With nothing
                        // selected, SelectedIndex is -1, so Argument3 stays -1.
                        _trigger.Argument3 = Convert.ToInt16(_comboBoxFloors.SelectedIndex);

                        // Argument4 is written only when the box is checked. Otherwise it keeps
                        // the -1 from the start of the handler.
                        if (_checkBoxRequireTriggerMode.IsChecked.HasValue)
                        {
                            if (_checkBoxRequireTriggerMode.IsChecked.Value)
                            {
                                _trigger.Argument4 = (short)MercuryTransMode.TriggerApply;
                            }
                        }

                        break;

                    case MercurySCPTransType.Change:
                        // The change-of-state filter is stored only when the CodeMap bit with
                        // value 8 is set. For example, CodeMap 12 (8 + 4) stores it, and CodeMap 4
                        // leaves Argument1 at -1.
                        if ((_trigger.CodeMap & 8L) > 0)
                        {
                            _trigger.Argument1 = Convert.ToInt16(_comboBoxChangeOfStateFilter.SelectedValue);
                        }

                        break;

                    case MercurySCPTransType.CommandInput:
                        // Walks the codes in list order and stops at the first selected
                        // secure-changed or alarm-changed code, so if both are selected only the
                        // earlier one's combo value is stored. The inner break leaves only the
                        // foreach, and the break after it leaves the switch.
                        foreach (TransactionCodeSelector transactionCodeSelector in _listViewTransactionCodes.Items)
                        {
                            if (transactionCodeSelector.TransactionCode == (short)MercurySCPTransCode.CommandPointSecureChanged)
                            {
                                if (transactionCodeSelector.IsSelected)
                                {
                                    _trigger.Argument1 = Convert.ToInt16(_comboBoxSecure.SelectedValue);
                                    break;
                                }
                            }
                            else if (transactionCodeSelector.TransactionCode == (short)MercurySCPTransCode.CommandPointAlarmChanged)
                            {
                                if (transactionCodeSelector.IsSelected)
                                {
                                    _trigger.Argument1 = Convert.ToInt16(_comboBoxAlarm.SelectedValue);
                                    break;
                                }
                            }
                        }

                        break;

                    case MercurySCPTransType.Keypad:
                        // Up to eight keypad digits are packed two per argument: first digit times
                        // 16 plus second digit. A missing second digit is filled with 15, and a
                        // missing pair gives 255. For example, "123" gives Argument1 = 1*16+2 =
                        // 18, Argument2 = 3*16+15 = 63, and Arguments 3 and 4 = 255. Each digit
                        // goes through Convert.ToInt16, so a non-digit character throws
                        // FormatException.
                        var triggerKeys = _textBoxKeypadDigits.Text.Trim();
                        var triggerKeysLength = triggerKeys.Length;

                        if (triggerKeysLength > 1)
                        {
                            _trigger.Argument1 = Convert.ToInt16((Convert.ToInt16(triggerKeys.Substring(0, 1)) * 16) + (Convert.ToInt16(triggerKeys.Substring(1, 1))));
                        }
                        else if (triggerKeysLength == 1)
                        {
                            _trigger.Argument1 = Convert.ToInt16((Convert.ToInt16(triggerKeys.Substring(0, 1)) * 16) + 15);
                        }
                        else
                        {
                            _trigger.Argument1 = Convert.ToInt16(255);
                        }

                        // Argument2 uses characters 3 and 4 (indexes 2 and 3). A length of exactly
                        // 3 pads the low half with 15.
                        if (triggerKeysLength > 3)
                        {
                            _trigger.Argument2 = Convert.ToInt16((Convert.ToInt16(triggerKeys.Substring(2, 1)) * 16) + (Convert.ToInt16(triggerKeys.Substring(3, 1))));
                        }
                        else if (triggerKeysLength == 3)
                        {
                            _trigger.Argument2 = Convert.ToInt16((Convert.ToInt16(triggerKeys.Substring(2, 1)) * 16) + 15);
                        }
                        else
                        {
                            _trigger.Argument2 = Convert.ToInt16(255);
                        }

                        // Argument3 uses characters 5 and 6 (indexes 4 and 5), following the same
                        // padding rule.
                        if (triggerKeysLength > 5)
                        {
                            _trigger.Argument3 = Convert.ToInt16((Convert.ToInt16(triggerKeys.Substring(4, 1)) * 16) + (Convert.ToInt16(triggerKeys.Substring(5, 1))));
                        }
                        else if (triggerKeysLength == 5)
                        {
                            _trigger.Argument3 = Convert.ToInt16((Convert.ToInt16(triggerKeys.Substring(4, 1)) * 16) + 15);
                        }
                        else
                        {
                            _trigger.Argument3 = Convert.ToInt16(255);
                        }

                        // Argument4 uses characters 7 and 8 (indexes 6 and 7). Characters past the
                        // eighth are ignored.
                        if (triggerKeysLength > 7)
                        {
                            _trigger.Argument4 = Convert.ToInt16((Convert.ToInt16(triggerKeys.Substring(6, 1)) * 16) + (Convert.ToInt16(triggerKeys.Substring(7, 1))));
                        }
                        else if (triggerKeysLength == 7)
                        {
                            _trigger.Argument4 = Convert.ToInt16((Convert.ToInt16(triggerKeys.Substring(6, 1)) * 16) + 15);
                        }
                        else
                        {
                            _trigger.Argument4 = Convert.ToInt16(255);
                        }

                        break;
                }

                // A same-controller trigger is saved only when IsValidTriggerIndex passes. When it
                // fails, nothing is saved or returned and the page stays open with the values
                // already copied into _trigger.
                if (_trigger.IsCrossController || (!_trigger.IsCrossController && IsValidTriggerIndex()))
                {
                    // Security settings are saved only when the permissions tab is shown.
                    if (_tabPermissions.Visibility == Visibility.Visible)
                    {
                        _permissionsControl.SaveSecurity();
                    }

                    // Only triggers bound to one controller are flagged for download, and only
                    // when they are new or their time zone was changed (see OnTimezoneChanged).
                    if (_timezoneChanged || _isNew)
                    {
                        if (!_trigger.IsCrossController)
                        {
                            _trigger.DownloadRequired = true;
                        }
                    }

                    _trigger.Update();

                    // The closing handler is detached before returning, so it no longer cancels
                    // the hosting window's close or calls OnReturn a second time.
                    _hostingWindow.Closing -= _hostingWindow_Closing;

                    OnReturn(new ReturnEventArgs<Trigger>(_trigger));
                }
            }
            else
            {
                // Abandoned response wizard: detach the closing handler and end this page with no
                // result.
                _hostingWindow.Closing -= _hostingWindow_Closing;
                OnReturn(null);
            }
        }

        /// <summary>
        /// Copies the automatic or override choice and the checked controllers into the trigger.
        /// The Controllers list is cleared and rebuilt from every selected entry in
        /// _allControllers. It accepts only the AccessPoint source type and throws
        /// NotSupportedException for any other.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private void SaveControllerConfiguration(MercurySCPTransSrcType sourceType)
        {
            if (sourceType == MercurySCPTransSrcType.AccessPoint)
            {
                // IsChecked.Value throws InvalidOperationException if the radio button's state is
                // null.
                if (_radioButtonAutomaticMode.IsChecked.Value)
                {
                    _trigger.IsControllerSelectionAutomatic = true;
                }
                else
                {
                    _trigger.IsControllerSelectionAutomatic = false;
                }

                _trigger.Controllers.Clear();

                foreach (var controller in _allControllers.Where(controller => controller.IsSelected))
                {
                    _trigger.Controllers.Add(controller.Node.Node_ID);
                }
            }
            else
            {
                throw new NotSupportedException("This method should only be called for valid action types!");
            }
        }

        /// <summary>
        /// Handles the Click event of the _buttonCancel control.
        /// </summary>
        private void _buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            // Cancel ends the page with a null result after detaching the closing handler.
            _hostingWindow.Closing -= _hostingWindow_Closing;
            OnReturn(null);
        }

        /// <summary>
        /// Handle cancel window closing.
        /// </summary>
        private void _hostingWindow_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Closing the window is cancelled and turned into a null return, so the page function
            // ends through OnReturn rather than by the window closing under it.
            e.Cancel = true;
            _hostingWindow.Closing -= _hostingWindow_Closing;
            OnReturn(null);
        }

        /// <summary>
        /// Handles the SelectionChanged event of the _comboBoxSourceTypes control.
        /// </summary>
        private void _comboBoxSourceTypes_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // The wait cursor is always cleared in finally, including when a load step throws
                // and the message is shown.
                Mouse.OverrideCursor = Cursors.Wait;
                // The new source type is read from the event's first added item. An empty
                // AddedItems throws here, and that exception is caught below and shown as a
                // message.
                short sourceTypeId = ((TransactionSourceType)e.AddedItems[0]).SourceType_ID;
                if (_comboBoxSourceTypes.SelectedIndex > -1)
                {
                    var transactionSourceType = (TransactionSourceType)_comboBoxSourceTypes.SelectedItem;
                    _comboBoxSourceTypes.ToolTip = transactionSourceType.Description;
                }
                else
                {
                    _comboBoxSourceTypes.ToolTip = null;
                }

                // Order matters. Source items and transaction types load first, and the codes are
                // loaded for whichever transaction type is selected once LoadTransactionTypes has
                // run.
                LoadSourceIds(sourceTypeId);

                LoadTransactionTypes(sourceTypeId);

                LoadTransactionCodes(sourceTypeId, Convert.ToInt16(_comboBoxTransactionType.SelectedValue));

                // Switches back to the transaction-codes tab, since the code list has just been
                // reloaded.
                _tabControlTransactionCodes.SelectedItem = _tabItemTransactionCodes;

                var transactionSourceTypeValue = (MercurySCPTransSrcType)sourceTypeId;
                switch (transactionSourceTypeValue)
                {
                    case MercurySCPTransSrcType.ControlPoint:
                    case MercurySCPTransSrcType.MonitorPoint:
                        // Only control and monitor points get a change-of-state filter list. The
                        // source is nulled first, then set to the matching query, and the first
                        // entry is selected if any exist. Other source types leave the combo as it
                        // was.
                        _comboBoxChangeOfStateFilter.ItemsSource = null;
                        if (transactionSourceTypeValue == MercurySCPTransSrcType.ControlPoint)
                        {
                            _comboBoxChangeOfStateFilter.ItemsSource = _queryCosControlPoint;
                        }
                        else
                        {
                            _comboBoxChangeOfStateFilter.ItemsSource = _queryCosMonitorPoint;
                        }

                        _comboBoxChangeOfStateFilter.Items.Refresh();

                        if (_comboBoxChangeOfStateFilter.Items.Count > 0)
                        {
                            _comboBoxChangeOfStateFilter.SelectedIndex = 0;
                        }
                        break;
                }

                // Extended filter tabs are refreshed last, after the source type, transaction type
                // and codes have all changed.
                RefreshFilterExtendedTabItems(false);
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message);
            }
            finally
            {
                Mouse.OverrideCursor = null;
            }
        }

        /// <summary>
        /// Handles the SelectionChanged event of the _comboBoxSourceId control.
        /// </summary>
        private void _comboBoxSourceId_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The source type is read from the type combo, not from this event, so this handler
            // follows whatever type is currently selected.
            var sourceTypeId = Convert.ToInt16(_comboBoxSourceTypes.SelectedValue);
            var transactionSourceType = (MercurySCPTransSrcType)sourceTypeId;

            // Time-zone sources are excluded because this branch casts the item to Node and reads
            // its description.
            if ((_comboBoxSourceId.SelectedItem != null) && (transactionSourceType != MercurySCPTransSrcType.TimeZone))
            {
                var node = (Node)_comboBoxSourceId.SelectedItem;
                _comboBoxSourceId.ToolTip = node.Description;

                if (transactionSourceType == MercurySCPTransSrcType.AccessPoint)
                {
                    _groupBoxSelectControllers.Visibility = Visibility.Visible;

                    // A node with both ids at -1 hides controller selection and forces automatic
                    // mode. Checking the radio button raises _radioButtonAutomaticMode_Checked.
                    if ((node.Node_ID == -1) && (node.NameSpace_ID == -1))
                    {
                        _groupBoxSelectControllers.Visibility = Visibility.Collapsed;
                        _radioButtonAutomaticMode.IsChecked = true;
                    }
                    else
                    {
                        // In automatic mode, a controller is marked selected exactly when
                        // SCPTimeZones has a row linking it to this node's id. Every other
                        // controller is unmarked.
                        if (_radioButtonAutomaticMode.IsChecked.GetValueOrDefault() == true)
                        {
                            var timezoneAssignments = _context.SCPTimeZones.Where(scpTimeZones => scpTimeZones.TimeZone_ID == node.Node_ID);

                            foreach (var listItem in this._allControllers)
                            {
                                listItem.IsSelected = timezoneAssignments.Any(timeZone => timeZone.SCP_ID == listItem.Node.Node_ID);
                            }

                            // Items.Refresh re-reads the list so the changed IsSelected flags are
                            // shown.
                            _listViewControllers.Items.Refresh();
                        }
                    }
                }

                // Host-communication needs are worked out from the source type and the chosen
                // node's namespace and id.
                DetermineIfRequiresHostCommunication(sourceTypeId, node.NameSpace_ID, node.Node_ID);
            }
            else
            {
                // With no item, or a time-zone source, an AccessPoint type hides controller
                // selection and the tooltip is cleared.
                if (transactionSourceType == MercurySCPTransSrcType.AccessPoint)
                {
                    _groupBoxSelectControllers.Visibility = Visibility.Collapsed;
                }

                _comboBoxSourceId.ToolTip = null;
            }

            // Card-specific details are reloaded for every source type except TimeZone, whether or
            // not an item is selected.
            if (transactionSourceType != MercurySCPTransSrcType.TimeZone)
            {
                LoadCardIdSpecificInformation(false);
            }
        }

        /// <summary>
        /// Handles the SelectionChanged event of the _comboBoxTransactionType control.
        /// </summary>
        private void _comboBoxTransactionType_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Codes are reloaded only when a transaction type is selected. With none, only the
            // tooltip is cleared, and the extended filter tabs are refreshed either way.
            if (_comboBoxTransactionType.SelectedIndex != -1)
            {
                _comboBoxTransactionType.ToolTip = ((TransactionType)_comboBoxTransactionType.SelectedItem).Description;

                LoadTransactionCodes(Convert.ToInt16(_comboBoxSourceTypes.SelectedValue), Convert.ToInt16(_comboBoxTransactionType.SelectedValue));
            }
            else
            {
                _comboBoxTransactionType.ToolTip = null;
            }

            RefreshFilterExtendedTabItems(false);
        }

        /// <summary>
        /// Handles the Checked event of the _listViewTransactionCodes control.
        /// </summary>
        private void _listViewTransactionCodes_Checked(object sender, RoutedEventArgs e)
        {
            // Each row's checkbox is bound to its TransactionCodeSelector, which is read from the
            // sender's DataContext and passed on with the new state.
            var transactionCodeSelector = (TransactionCodeSelector)((CheckBox)sender).DataContext;
            HandleTransactionCodeCheckChangedEvent(sender, true, transactionCodeSelector);
        }

        /// <summary>
        /// Handles the UnChecked event of the _listViewTransactionCodes control.
        /// </summary>
        private void _listViewTransactionCodes_UnChecked(object sender, RoutedEventArgs e)
        {
            var transactionCodeSelector = (TransactionCodeSelector)((CheckBox)sender).DataContext;
            HandleTransactionCodeCheckChangedEvent(sender, false, transactionCodeSelector);
        }

        /// <summary>
        /// Handles the Checked event of the _checkBoxEnableUserLevel control.
        /// </summary>
        private void _checkBoxEnableUserLevel_Checked(object sender, RoutedEventArgs e)
        {
            // Errors are handed to the application exception handler and then to the wizard's
            // dialog-error routine instead of propagating out of the event.
            try
            {
                HandleUserLevelCheckChanged();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                UIElementHelper.HandleWizardDialogError();
            }
        }

        /// <summary>
        /// Handles the Unchecked event of the _checkBoxEnableUserLevel control.
        /// </summary>
        private void _checkBoxEnableUserLevel_Unchecked(object sender, RoutedEventArgs e)
        {
            // Same handling as the Checked case; both states run the same user-level logic.
            try
            {
                HandleUserLevelCheckChanged();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                UIElementHelper.HandleWizardDialogError();
            }
        }

        /// <summary>
        /// Handles the KeyUp event of the _listViewTransactionCodes control.
        /// </summary>
        private void _listViewTransactionCodes_KeyUp(object sender, KeyEventArgs e)
        {
            // Space toggles the checkbox in the selected row's container, which raises the Checked
            // or Unchecked handlers above. A checkbox in the null (indeterminate) state is left
            // unchanged.
            if (e.Key == Key.Space)
            {
                if (_listViewTransactionCodes.SelectedItem != null)
                {
                    DependencyObject conatiner = _listViewTransactionCodes.ItemContainerGenerator.ContainerFromItem(_listViewTransactionCodes.SelectedItem);
                    var checkbox = UIElementHelper.TryFindChild<CheckBox>(conatiner);
                    if (checkbox != null)
                    {
                        if (checkbox.IsChecked == true)
                        {
                            checkbox.IsChecked = false;
                        }
                        else if (checkbox.IsChecked == false)
                        {
                            checkbox.IsChecked = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles the MouseUp event of the _listViewTransactionCodes control.
        /// </summary>
        private void _listViewTransactionCodes_MouseUp(object sender, MouseButtonEventArgs e)
        {
            //To deselect all items in the list when a mouse button is clicked outside a list item
            HitTestResult result = VisualTreeHelper.HitTest(_listViewTransactionCodes, e.GetPosition(_listViewTransactionCodes));

            // A click that lands outside any ListViewItem clears the selection.
            var listViewItem = UIElementHelper.TryFindParent<ListViewItem>(result.VisualHit);
            if (listViewItem == null)
            {
                _listViewTransactionCodes.SelectedItem = null;
            }
        }

        /// <summary>
        /// Handles the Click event of the _buttonAdvancedPointSelection control.
        /// </summary>
        private void _buttonAdvancedPointSelection_Click(object sender, RoutedEventArgs e)
        {
            // Opens the point picker over the combo's current items, preselecting the current item
            // when there is one. The ItemsSource must be castable to a sequence of Node. On OK the
            // pick is written back to the combo, which raises _comboBoxSourceId_SelectionChanged
            // when it differs.
            if (_comboBoxSourceId.SelectedItem != null)
            {
                var item = (Node)_comboBoxSourceId.SelectedItem;
                
                var pointSelectionWindow = new PointSelectionWindow((IEnumerable<TelmeVan.Premisys.Node>)_comboBoxSourceId.ItemsSource, item, null);
                if (pointSelectionWindow.ShowDialog() == true)
                {
                    _comboBoxSourceId.SelectedItem = pointSelectionWindow.SelectedPoint;
                }
            }
            else if (_comboBoxSourceId.Items.Count > 0)
            {
                var pointSelectionWindow = new PointSelectionWindow((IEnumerable<Node>)_comboBoxSourceId.ItemsSource, null, null);
                if (pointSelectionWindow.ShowDialog() == true)
                {
                    _comboBoxSourceId.SelectedItem = pointSelectionWindow.SelectedPoint;
                }
            }
        }

        /// <summary>
        /// Time-zone creation is offered only once the asset collection has loaded its time zones.
        /// </summary>
        private void _buttonAddTimeZone_Click(object sender, RoutedEventArgs e)
        {
            if (_assetCollection.TimeZones != null)
            {
                this.CreateTimeZone();
            }
        }

        /// <summary>
        /// Edits the time zone named in the time combo. On OK the time list is reloaded around the
        /// new name, and the source-item list is reloaded too when the chosen source type's display
        /// text is the time-zone label.
        /// </summary>
        private void _buttonEditTimeZone_Click(object sender, RoutedEventArgs e)
        {
            if (_assetCollection.TimeZones != null)
            {
                string oldTimeZoneName = _comboBoxTimes.Text;
                string newTimeZoneName = String.Empty;

                System.Windows.Forms.DialogResult resultDialogResult = this.OpenTimeZoneDialog(oldTimeZoneName, out newTimeZoneName);

                if (resultDialogResult == System.Windows.Forms.DialogResult.OK)
                {
                    LoadTimeSelections(newTimeZoneName);

                    if (_comboBoxSourceTypes.Text == ResUI.Time_Zone)
                    {
                        LoadSourceItemsWithTimeZones(newTimeZoneName);
                    }
                }
            }
        }

        /// <summary>
        /// The whole body is skipped while _listViewControllers is still null. In automatic mode
        /// the list is disabled, and for an access point with a selected item, controllers are
        /// marked from the SCPTimeZones rows for that point, as in
        /// _comboBoxSourceId_SelectionChanged.
        /// </summary>
        private void _radioButtonAutomaticMode_Checked(object sender, RoutedEventArgs e)
        {
            if (_listViewControllers != null)
            {
                _listViewControllers.IsEnabled = false;

                var sourceType = (MercurySCPTransSrcType)((TransactionSourceType)_comboBoxSourceTypes.SelectedItem).SourceType_ID;

                if (sourceType == MercurySCPTransSrcType.AccessPoint && _comboBoxSourceId.SelectedItem != null)
                {
                    var pointId = ((Node)_comboBoxSourceId.SelectedItem).Node_ID;
                    var query = _context.SCPTimeZones.Where(scpTimeZones => scpTimeZones.TimeZone_ID == pointId).Select(scpTimeZones => scpTimeZones.SCP_ID).ToList();

                    _allControllers.ForEach(controller => controller.IsSelected = query.Contains(controller.Node.Node_ID));

                    _listViewControllers.Items.Refresh();
                }

                DetermineIfRequiresHostCommunication();
            }
        }

        /// <summary>
        /// Override mode enables the controller list for manual selection and re-checks host
        /// communication.
        /// </summary>
        private void _radioButtonOverrideMode_Checked(object sender, RoutedEventArgs e)
        {
            _listViewControllers.IsEnabled = true;
            DetermineIfRequiresHostCommunication();
        }

        /// <summary>
        /// Any change to a controller checkbox re-evaluates host communication for the new
        /// selection.
        /// </summary>
        private void CheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            DetermineIfRequiresHostCommunication();
        }

        private void CheckBox_Checked(object sender, RoutedEventArgs e)
        {
            DetermineIfRequiresHostCommunication();
        }

        /// <summary>
        /// Sets the flag that makes the return handler mark a same-controller trigger for download.
        /// </summary>
        private void OnTimezoneChanged(object sender, EventArgs e)
        {
            _timezoneChanged = true;
        }
        #endregion
    }
}
