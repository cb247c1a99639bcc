/*
 * Drives the NDE tab of the card properties form: it keeps the issue-code combo box in step with
 * the chosen card format, describes the chosen card function, fills the site-code and issue-code
 * combo boxes from values already stored on cards, and lists the locks the user may log against in
 * a grid of check boxes. LoadNdeLocksInGrid writes each grid row in a fixed column order, and
 * AssignedAcrs later reads those cells back to build the card's lock assignments. The field
 * _issueCodeIndexStore holds the issue-code selection. SetupIssueCodeCombobox seeds it, and the
 * card-format handler saves and restores it as formats change. The two validators check the NDE
 * entries only while the NDE tab is in the hardware-type tab control; otherwise they write 1 into
 * the combo boxes.
 */
namespace TelmeVan.AccessUI.PropertiesDialogs
{
    #region using directives

    using System;
    using AppContext = TelmeVan.AppContext;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System.Windows.Forms;
    using TelmeVan.CustomValidation;
    using TelmeVan.AccessUI.Objects;
    using TelmeVan.AccessUI.Properties;
    using TelmeVan.Common.Support;
    using TelmeVan.Common.Security;
    using TelmeVan.BusinessObject;
    using TelmeVan.Premisys;
    using TelmeVan.Access.Common;
    using TelmeVan.Access;
    using TelmeVan.Report;
    using EngageCardFormats.Nde;
    using CardAcrAssignment = TelmeVan.AccessUI.Objects.CardAcrAssignment;

    #endregion

    public partial class CardProperties : System.Windows.Forms.Form
    {
        #region Fields

        #region NDE tab controls

        // these are the card formats that support issue codes
        private static readonly List<LockCardFormat> FormatsThatSupportIssueCode = new List<LockCardFormat>
        {
            LockCardFormat.MifareClassicEvenParity128Bit,
            LockCardFormat.MifareClassicOddParity128Bit,
            LockCardFormat.SEOSExtractAccessControlDataLibrary
        };
        #endregion NDE tab controls

        #endregion Fields

        #region Methods

        #region Event Handlers

        /// <summary>
        /// Enables the issue-code controls only for formats listed in FormatsThatSupportIssueCode.
        /// Switching to an unsupported format blanks the issue code without losing it, and
        /// switching back restores the saved choice.
        /// </summary>
        private void _comboBoxNdeCardFormat_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // A SelectedValue that is not a LockCardFormat, such as null while the combo box is
            // still being bound, counts as a format without issue codes.
            var supportsIssueCodes = false;
            if (_comboBoxNdeCardFormat.SelectedValue is LockCardFormat selectedFormat)
            {
                supportsIssueCodes = FormatsThatSupportIssueCode.Contains(selectedFormat);
            }

            if (supportsIssueCodes)
            {
                // Restores the position saved when an unsupported format was chosen, or the one
                // set by SetupIssueCodeCombobox.
                _comboBoxEngageIssueCode.SelectedIndex = _issueCodeIndexStore;
            }
            else
            {
                // The position is saved only when something is selected. Otherwise a second switch
                // between two unsupported formats would overwrite the saved position with -1.
                if (_comboBoxEngageIssueCode.SelectedIndex != -1)
                {
                    _issueCodeIndexStore = _comboBoxEngageIssueCode.SelectedIndex;
                }
                // Setting -1 clears the visible selection, so no issue code is shown for a format
                // that cannot carry one.
                _comboBoxEngageIssueCode.SelectedIndex = -1;
            }

            _labelEngageIssueCode.Enabled = supportsIssueCodes;
            _comboBoxEngageIssueCode.Enabled = supportsIssueCodes;
        }

        /// <summary>
        /// Updates the description label and the warning label for the chosen card function. The
        /// warning text is chosen first, and the switch below then decides whether it is shown.
        /// </summary>
        private void _comboBoxNdeCardFunction_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // With no selection there is nothing to describe, and the cast below would fail.
            if (_comboBoxNdeCardFunction.SelectedItem == null)
                return;

            TelmeVan.Premisys.Nde.CardFunction card_function = ((KeyValuePair<string, TelmeVan.Premisys.Nde.CardFunction>)_comboBoxNdeCardFunction.SelectedItem).Value;
            // The five auxiliary functions get the devices warning, and every other function gets
            // the control warning. The text is set even when the switch later hides the label.
            if (card_function == TelmeVan.Premisys.Nde.CardFunction.Aux_Latch ||
                card_function == TelmeVan.Premisys.Nde.CardFunction.Aux_Momentary ||
                card_function == TelmeVan.Premisys.Nde.CardFunction.Aux_Toggle ||
                card_function == TelmeVan.Premisys.Nde.CardFunction.Main_Aux_Latch ||
                card_function == TelmeVan.Premisys.Nde.CardFunction.Main_Aux_Toggle)
            {
                _labelFunctionWarning.Text = Resources.Engage_Devices_Warning;
            }
            else
            {
                _labelFunctionWarning.Text = Resources.Engage_Control_Warning;
            }

            // Each case sets the description from resources and decides whether the warning label
            // is visible. Lockdown, OneTimeUse, UpdateFromServer and the five auxiliary functions
            // show it, and the rest hide it.
            switch (((KeyValuePair<string, TelmeVan.Premisys.Nde.CardFunction>)_comboBoxNdeCardFunction.SelectedItem).Value)
            {
                case TelmeVan.Premisys.Nde.CardFunction.Normal:
                    _labelCardFunctionDescription.Text = Resources.Normal___Opens_the_lock_for_a_specified_time_defined_by_the_relock_delay_;
                    _labelFunctionWarning.Visible = false;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.Toggle:
                    _labelCardFunctionDescription.Text = Resources.Toggle__Toggles_the_lock_between_locked_and_unlocked_;
                    _labelFunctionWarning.Visible = false;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.Freeze:
                    _labelCardFunctionDescription.Text = Resources.Freeze__Sets_the_lock_to_secured_lockout_mode__Only_a_Pass_Through_card_can_unlock_the_lock__Present_a_Freeze_card_to_return_the_lock_to_normal_;
                    _labelFunctionWarning.Visible = false;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.Lockdown:
                    _labelCardFunctionDescription.Text = Resources.Lockdown__Sets_the_lock_to_secured_lockout_mode_Only_a_Pass_Through_card_can_unlock_the_lock__Same_as_Freeze__but_cannot_be_used_to_return_the_lock_to_normal_;
                    _labelFunctionWarning.Visible = true;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.PassThrough:
                    _labelCardFunctionDescription.Text = Resources.Pass_Through__Able_to_unlock_a_lock_that_is_in_secured_lockout_mode_;
                    _labelFunctionWarning.Visible = false;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.OneTimeUse:
                    _labelCardFunctionDescription.Text = Resources.One_Time_Use__Opens_the_lock_only_once_with_the_Normal_function__Once_used_on_a_lock_it_will_no_longer_work_on_that_lock_It_can_still_work_on_other_locks_to_which_it_has_been_assigned_;
                    _labelFunctionWarning.Visible = true;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.DeleteAndAlarm:
                    _labelCardFunctionDescription.Text = Resources.Delete_with_Alarm__Generate_a_transaction_that_the_card_was_used__However__the_credential_will_not_unlock_the_lock_;
                    _labelFunctionWarning.Visible = false;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.UpdateFromServer:
                    _labelCardFunctionDescription.Text = Resources.Update_From_Server__Triggers_an_update_from_server__Note__The_lock_must_have_firmware_2_5_or_greater_;
                    _labelFunctionWarning.Visible = true;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.Aux_Latch:
                    _labelCardFunctionDescription.Text = Resources.Aux_Momentary_Unlock;
                    _labelFunctionWarning.Visible = true;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.Aux_Momentary:
                    _labelCardFunctionDescription.Text = Resources.Main_Aux_Momentary_Unlock;
                    _labelFunctionWarning.Visible = true;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.Aux_Toggle:
                    _labelCardFunctionDescription.Text = Resources.Aux_Toggle;
                    _labelFunctionWarning.Visible = true;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.Main_Aux_Toggle:
                    _labelCardFunctionDescription.Text = Resources.Main_Aux_Toggle;
                    _labelFunctionWarning.Visible = true;
                    break;
                case TelmeVan.Premisys.Nde.CardFunction.Main_Aux_Latch:
                    _labelCardFunctionDescription.Text = Resources.Main_Aux_PassThru;
                    _labelFunctionWarning.Visible = true;
                    break;
                // Any other function value gets an empty description and no warning.
                default:
                    _labelCardFunctionDescription.Text = string.Empty;
                    _labelFunctionWarning.Visible = false;
                    break;
            }
        }

        /// <summary>
        /// Builds the list of site codes for the site-code combo box from the codes already stored
        /// on cards, plus the code of the card being edited.
        /// </summary>
        private static List<int> GetCurrentNdeSiteCodes(int currentSiteCode = -1)
        {
            using (PremisysDataContext ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Null and -1 are excluded, and Distinct collapses cards that share a code, so
                // each code appears once.
                List<int> siteCodes = ctx.Cards
                                   .Where(s => s.SiteCode != null && s.SiteCode != -1)
                                   .Select(s => (int)s.SiteCode)
                                   .Distinct()
                                   .ToList();
                // The card's own code is added when it is 0 or more and no stored card uses it
                // yet, so the combo box can still show it. With the default -1, nothing is added.
                if (currentSiteCode > -1 && siteCodes.All(s => s != currentSiteCode))
                {
                    siteCodes.Add(currentSiteCode);
                }

                // Sorts ascending whatever the database order was. For example, stored codes 5, 2,
                // 5 and a current code of 7 give 2, 5, 7.
                siteCodes.Sort();

                return siteCodes;
            }
        }

        /// <summary>
        /// Works like GetCurrentNdeSiteCodes, but reads EngageIssueCode and takes a nullable
        /// current code.
        /// </summary>
        private static List<int> GetCurrentEngageIssueCodes(int? currentIssueCode = -1)
        {
            using (PremisysDataContext ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var issueCode = ctx.Cards
                                   .Where(c => c.EngageIssueCode != null && c.EngageIssueCode != -1)
                                   .Select(c => (int)c.EngageIssueCode)
                                   .Distinct()
                                   .ToList();
                // A null or negative current code adds nothing. Otherwise a code missing from the
                // stored ones is appended before sorting, so stored codes 4 and 1 with current 3
                // give 1, 3, 4.
                if (currentIssueCode != null && currentIssueCode > -1 && issueCode.All(s => s != currentIssueCode))
                {
                    issueCode.Add((int)currentIssueCode);
                }

                issueCode.Sort();

                return issueCode;
            }
        }

        /// <summary>
        /// Adds one grid row for each NDE lock node that the user has logging permission for. The
        /// row holds whether the card is already assigned to that lock, the lock's site name, name,
        /// id, namespace and type.
        /// </summary>
        private void LoadNdeLocksInGrid()
        {
            using (PremisysDataContext ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Loads the five lock namespaces together with the ResidentDoor and EngageOnline
                // nodes into memory. The site lookups below search only this list, so a parent
                // outside these namespaces yields no site.
                var miterableNodes = ctx.Nodes
                           .Where(s => s.NameSpace_ID == (int)NodeNamespaces.EngageOffline ||
                                       s.NameSpace_ID == (int)NodeNamespaces.LinkedLockNde ||
                                       s.NameSpace_ID == (int)NodeNamespaces.LinkedLockSc ||
                                       s.NameSpace_ID == (int)NodeNamespaces.LinkedLockLe ||
                                       s.NameSpace_ID == (int)NodeNamespaces.ResidentDoor || // resident door
                                       s.NameSpace_ID == (int)NodeNamespaces.LinkedLockCte || // linked cte NDE lock
                                       s.NameSpace_ID == (int)NodeNamespaces.EngageOnline
                           )
                           .Select(s => new
                           {
                               Node_ID = s.Node_ID,
                               NameSpace_ID = s.NameSpace_ID,
                               Parent_Node_ID = s.Parent_Node_ID,
                               Name = s.Name
                           })
                           .ToList();

                // Only the five lock namespaces get rows. ResidentDoor and EngageOnline nodes are
                // loaded only so they can be found as parents.
                foreach (var lockNode in miterableNodes.Where(
                    s => s.NameSpace_ID == (int)NodeNamespaces.EngageOffline ||
                         s.NameSpace_ID == (int)NodeNamespaces.LinkedLockNde ||
                         s.NameSpace_ID == (int)NodeNamespaces.LinkedLockSc ||
                         s.NameSpace_ID == (int)NodeNamespaces.LinkedLockLe ||
                         s.NameSpace_ID == (int)NodeNamespaces.LinkedLockCte))
                {
                    // check for permissions
                    if ((lockNode.NameSpace_ID == (int)NodeNamespaces.EngageOffline &&
                        GroupSecurity.UserHasObjectPermission((int)lockNode.Node_ID, typeof(EngageLock).ToString(), AccessPermissionType.Logging)) ||
                        (lockNode.NameSpace_ID == (int)NodeNamespaces.LinkedLockNde &&
                        GroupSecurity.UserHasObjectPermission((int)lockNode.Node_ID, typeof(LinkedEngageLockNde).ToString(), AccessPermissionType.Logging)) ||
                        (lockNode.NameSpace_ID == (int)NodeNamespaces.LinkedLockSc &&
                        GroupSecurity.UserHasObjectPermission((int)lockNode.Node_ID, typeof(LinkedEngageLockSc).ToString(), AccessPermissionType.Logging)) ||
                        (lockNode.NameSpace_ID == (int)NodeNamespaces.LinkedLockLe &&
                        GroupSecurity.UserHasObjectPermission((int)lockNode.Node_ID, typeof(LinkedEngageLockLe).ToString(), AccessPermissionType.Logging)) ||
                        (lockNode.NameSpace_ID == (int)NodeNamespaces.LinkedLockCte &&
                        GroupSecurity.UserHasObjectPermission((int)lockNode.Node_ID, typeof(LinkedEngageLockCte).ToString(), AccessPermissionType.Logging)))
                    {
                        // site holds an anonymous node or null. It is dynamic so GetLockSiteLabel
                        // can read its Name at run time.
                        var site = default(dynamic);
                        // An offline lock hangs directly under its site. A linked lock hangs under
                        // a gateway node, so its site is the gateway's parent.
                        switch (lockNode.NameSpace_ID)
                        {
                            case (int)NodeNamespaces.EngageOffline:
                            case (int)NodeNamespaces.ResidentDoor:
                                // parent object
                                site = miterableNodes.FirstOrDefault(s => s.Node_ID == lockNode.Parent_Node_ID);
                                break;
                            case (int)NodeNamespaces.LinkedLockNde:
                            case (int)NodeNamespaces.LinkedLockSc:
                            case (int)NodeNamespaces.LinkedLockLe:
                            case (int)NodeNamespaces.LinkedLockCte:
                                // grand parent object
                                var gatewayNode = miterableNodes.FirstOrDefault(s => s.Node_ID == lockNode.Parent_Node_ID);
                                // Without the gateway in the loaded list, site stays null and the
                                // row gets an empty site label.
                                if (gatewayNode != null)
                                {
                                    site = miterableNodes.FirstOrDefault(s => s.Node_ID == gatewayNode.Parent_Node_ID);
                                }
                                break;
                        }

                        // Cell order must match the grid columns that AssignedAcrs reads back. The
                        // check box is ticked when the card already has an assignment with the
                        // same node id and namespace. The node id is stored as a short so the
                        // later unboxing cast succeeds.
                        _dataGridViewLockAccessGroups.Rows.Add((_card.AcrAssignments != null &&
                        _card.AcrAssignments.Any(s => s.NodeId == (short)lockNode.Node_ID &&
                                                      s.NamespaceId == lockNode.NameSpace_ID) ? true : false), // is selected
                                                      GetLockSiteLabel(site, lockNode.NameSpace_ID), // Site
                                                      lockNode.Name,
                                                      (short)lockNode.Node_ID,
                                                      lockNode.NameSpace_ID,
                                                      GetLockTypeName(lockNode.NameSpace_ID));
                    }
                }
            }
        }

        /// <summary>
        /// Gives the text for the grid's site column.
        /// </summary>
        private static string GetLockSiteLabel(dynamic ndeSiteNode, short lockNamespace)
        {
            // Resident doors always show the fixed resource label, whatever node was found.
            if (lockNamespace == (int)NodeNamespaces.ResidentDoor)
                return global::TelmeVan.Properties.Resources.ResidentDoorSiteLabel;

            // Name is resolved through dynamic binding. A missing site gives an empty label.
            return (ndeSiteNode != null ? ndeSiteNode.Name : string.Empty);
        }

        /// <summary>
        /// Maps a lock namespace to the type text in the grid.
        /// </summary>
        private static string GetLockTypeName(short lockNamespace)
        {
            switch (lockNamespace)
            {
                case (int)NodeNamespaces.EngageOffline:     // offline NDE lock
                    return ResUI.Offline;
                case (int)NodeNamespaces.ResidentDoor:      // resident door
                    return ResUI.Resident;
                // Every linked-lock namespace falls here and shows as online.
                default:
                    return ResUI.StatusOnline;              // online locks
            }
        }

        /// <summary>
        /// Turns each ticked grid row back into a CardAcrAssignment. It relies on the cells holding
        /// the bool and short values written by LoadNdeLocksInGrid, because the unboxing casts need
        /// those exact types.
        /// </summary>
        private List<CardAcrAssignment> AssignedAcrs()
        {
            return _dataGridViewLockAccessGroups.Rows.Cast<DataGridViewRow>()
                .Where(s => (bool)s.Cells[_dataGridViewCheckBoxColumnLockAssignAccessGroup.Index].Value == true)
                .Select(s => new CardAcrAssignment { NamespaceId = (short)s.Cells[_dataGridViewTextBoxColumnNamespaceId.Index].Value, NodeId = (short)s.Cells[_dataGridViewTextBoxColumnLockId.Index].Value, AcrName = (string)s.Cells[_dataGridViewTextBoxColumnLockName.Index].Value }).ToList();
        }

        /// <summary>
        /// Checks the site code only while the NDE tab is part of the hardware-type tab control.
        /// </summary>
        private void _customValidatorNdeSiteCode_Validating(object sender, TelmeVan.CustomValidation.CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // Starts as valid, so the check passes unless the parse below fails.
                e.Valid = true;

                if (_tabControlHardwareType.Contains(_tabPageNde))
                {
                    // Parsing as uint rejects empty text, negative numbers and any non-numeric
                    // input, as well as values above uint's range.
                    if (!uint.TryParse(_comboBoxNdeSiteCode.Text, out uint value))
                    {
                        e.Valid = false;
                    }
                }
                else
                {
                    // Without the NDE tab, the field is filled with 1 and the check passes.
                    _comboBoxNdeSiteCode.Text = 1.ToString();  // default value
                }

            }
            catch (Exception ex)
            {
                // Exceptions go to the application's handler instead of escaping the validator.
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// Requires a parseable unsigned issue code only when the NDE tab is present and the
        /// selected format is in FormatsThatSupportIssueCode.
        /// </summary>
        private void _customValidatorEngageIssueCode_Validating(object sender, TelmeVan.CustomValidation.CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                if (_tabControlHardwareType.Contains(_tabPageNde))
                {
                    if (_comboBoxNdeCardFormat.SelectedValue is LockCardFormat selectedFormat)
                    {
                        // For formats without issue codes, or when no format value is selected,
                        // any text, including an empty one, is accepted.
                        if (FormatsThatSupportIssueCode.Contains(selectedFormat) &&
                            !uint.TryParse(_comboBoxEngageIssueCode.Text, out uint value))
                        {
                            e.Valid = false;
                        }
                    }
                }
                else
                {
                    // As with the site code, 1 is written when the NDE tab is absent.
                    _comboBoxEngageIssueCode.Text = 1.ToString();  // default value
                }

            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        #endregion Event Handlers

        /// <summary>
        /// Binds the site-code combo box to the list from GetCurrentNdeSiteCodes and selects the
        /// given code.
        /// </summary>
        private void SetupSiteCodeCombobox(int siteCode)
        {
            _comboBoxNdeSiteCode.DataSource = GetCurrentNdeSiteCodes(siteCode);
            // FirstOrDefault returns the matching item value, not a position, and yields 0 when
            // nothing matches. For siteCode 7 and items 2, 5, 7, it gives 7, and 7 becomes the
            // SelectedItem.
            int index = _comboBoxNdeSiteCode.Items
                .Cast<int>()
                .FirstOrDefault(s => s == siteCode);
            if (index != -1)
            {
                _comboBoxNdeSiteCode.SelectedItem = index;
            }
        }

        /// <summary>
        /// Binds the issue-code combo box the same way and records the resulting position for the
        /// card-format handler.
        /// </summary>
        private void SetupIssueCodeCombobox(int? issueCode)
        {
            _comboBoxEngageIssueCode.DataSource = GetCurrentEngageIssueCodes(issueCode);
            // The comparison is against a nullable value, so a null issueCode matches nothing and
            // the result is 0.
            int index = _comboBoxEngageIssueCode.Items
                .Cast<int>()
                .FirstOrDefault(s => s == issueCode);
            if (index != -1)
            {
                // Selection is by item value. For issueCode 3 and items 1, 3, item 3 is selected,
                // and the store below becomes position 1.
                _comboBoxEngageIssueCode.SelectedItem = index;

                // synchronize the store index to the current selection
                _issueCodeIndexStore = _comboBoxEngageIssueCode.SelectedIndex;
            }
        }

        #endregion Methods

    }
}
