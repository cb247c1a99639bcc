/*
 * Copies the card's user levels into a seven-slot grid and, on refresh, writes every editable
 * control of the card properties dialog back onto the `_card` object. `SetupUserLevels` first
 * checks view permission on each nonzero user level the card holds. If the check fails it shows an
 * error and closes the dialog. Otherwise it fills `UserLevelSelection` with an ID-to-value map and
 * builds seven combo rows. `RefreshFields` later reads those seven rows by index and looks each
 * chosen ID up in the same map, so the grid must hold its seven rows before a refresh. Smaller
 * helpers read the card number and encoded data, choose the tab holding a failed validator, and
 * hide access-group rows by name filter and permission.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Forms;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Cardholders;
using TelmeVan.Common;
using TelmeVan.Common.Filters;
using TelmeVan.CustomValidation;
using TelmeVan.Legacy;
using TelmeVan.Premisys;
using TelmeVan.Utilities;
using PresentationControls.ColorButton;
using Card = TelmeVan.AccessUI.Objects.Card;

#endregion

namespace TelmeVan.AccessUI.PropertiesDialogs
{
    using System.ComponentModel;
    using System.Globalization;

    using global::AccessUI.Common.Model;
    using global::AccessUI.DataSource;

    using EngageCardFormats.Nde;

    using TelmeVan.AccessUI.CredentialCommands;
    using TelmeVan.AccessUI.Model.Interfaces;
    using TelmeVan.Cardholders.UI.Contexts;
    using TelmeVan.Cardholders.UI.ViewModels.AdvancedOptions;
    using TelmeVan.Common.Security;
    using TelmeVan.Extensions;
    using TelmeVan.PluginHost.EntityEditor;
    using TelmeVan.Premisys.Nde;
    using TelmeVan.Types;

    public partial class CardProperties : Form
    {
        #region Common Setup

        /// <summary>
        /// Builds the user-level grid only after confirming the user may view every user level
        /// already on the card; a level of zero is skipped because the grid also uses zero for a
        /// slot with no level.
        /// </summary>
        [Localizable(false)]
        private void SetupUserLevels()
        {
            // Starting at true lets a card with a null level array, or only zero levels, pass the
            // check.
            bool userLevelHasPermissions = true;

            if (this._card.UserLevels != null)
            {
                foreach (short sLevel in this._card.UserLevels)
                {
                    if (sLevel != 0)
                    {
                        // Once any level is denied the flag stays false, and the break below stops
                        // at that first denied level.
                        userLevelHasPermissions &=
                            GroupSecurity.UserHasObjectPermission(
                                sLevel,
                                typeof(UserLevel).ToString(),
                                AccessPermissionType.View);

                        if (!userLevelHasPermissions)
                        {
                            break;
                        }
                    }
                }
            }

            if (userLevelHasPermissions)
            {
                // Levels without a Node are left out; the same list is the combo data source (Name
                // shown, ID stored) and the source for the selection map.
                var userLevels =
                    (from ul in TelmeVan.Premisys.UserLevel.Enumerate()
                     where ul.Node != null
                     select new { ul.Node.Name, ul.Node.Description, ID = ul.UserLevel_ID }).ToList();

                foreach (var userLevel in userLevels)
                {
                    // IDs of zero or below get no map entry, so a slot holding one of them keeps a
                    // value of 0 in RefreshFields.
                    if (userLevel.ID > 0)
                    {
                        short userLevelNumber;

                        // NumberStyles.None accepts only bare digits, with no sign, spaces or
                        // separators. For example, ID 15 named "1" maps 15→1, ID 16 named "Night"
                        // maps 16→16, and ID 17 named "3" also falls through and maps 17→17.
                        if (short.TryParse(userLevel.Name, NumberStyles.None, CultureInfo.InvariantCulture, out userLevelNumber))
                        {
                            if (userLevelNumber == 1 || userLevelNumber == 2)
                            {
                                // Only set the userlevels set is 1 and 2.
                                UserLevelSelection.Add(userLevel.ID, userLevelNumber);
                                continue;
                            }
                        }
                        UserLevelSelection.Add(userLevel.ID, userLevel.ID);
                    }
                }

                // Seven rows match the seven-element arrays RefreshFields allocates and the
                // Rows[0..6] indexes it reads, so both counts must change together.
                for (int i = 0; i < 7; i++)
                {
                    DataGridViewTextBoxCell dtTextCell =
                        new DataGridViewTextBoxCell { Value = string.Format("Slot {0}:", i + 1) };

                    // The combo starts on the card's level for this slot, or on 0 when the card
                    // has fewer than seven levels or none. RefreshFields unboxes this value as a
                    // short.
                    DataGridViewComboBoxCell dtComboCell = new DataGridViewComboBoxCell
                                                                {
                                                                    DataSource = userLevels,
                                                                    DisplayMember = "Name",
                                                                    ValueMember = "ID",
                                                                    Value = this._card.UserLevels != null && i < this._card.UserLevels.Length
                                                                                ? this._card.UserLevels[i]
                                                                                : (short)0
                                                                };

                    // Each row gets its own copy of the grid's default style rather than sharing
                    // the grid's instance.
                    DataGridViewRow gridRow = new DataGridViewRow
                    {
                        DefaultCellStyle = new DataGridViewCellStyle(this._dataGridUserLevels.DefaultCellStyle)
                    };
                    gridRow.Cells.Add(dtTextCell);
                    gridRow.Cells.Add(dtComboCell);
                    this._dataGridUserLevels.Rows.Add(gridRow);
                }
            }
            else
            {
                // No rows are added on this path; the dialog is cancelled and closed instead.
                HandleEncapsulatedViewPermissionError();
                return;

            }
        }

        #endregion

        #region Event/Data/Update Methods

        /// <summary>
        /// Pushes control values onto the card. Any exception goes to the application handler and
        /// is rethrown only when the handler returns true; otherwise it is swallowed and the card
        /// may be left with only the fields set before the failure.
        /// </summary>
        private void RefreshFields()
        {
            try
            {
                // Only a new card takes its number and encoded data from the controls; a saved
                // card keeps the ones it has.
                if (this._card.SaveState == Card.SaveStateType.New)
                {
                    // Get the card before updating.

                    this._card.CardNumber = this.GetCardNumber();
                    this._card.EncodedData = this.GetCardEncodedData();
                }
                // Int16.MinValue marks "no value" here and for use count and antipassback below.
                // Int16.Parse throws on non-numeric text or on values outside -32768..32767, and
                // the catch block handles that.
                this._card.IssueCode = this._textBoxIssueCode.Text.Length > 0
                    ? Int16.Parse(this._textBoxIssueCode.Text)
                    : Int16.MinValue;

                // The PIN is kept only when its checkbox is ticked and the box is non-empty; any
                // other case clears it.
                if (this._textBoxPinNumber.Text.Length > 0 && this._checkBoxPinNumber.Checked)
                {
                    this._card.PIN = this._textBoxPinNumber.Text;
                }
                else
                {
                    this._card.PIN = string.Empty;
                }

                if (this._textBoxUseLimit.Text.Length > 0 && this._checkBoxUseLimit.Checked)
                {
                    this._card.UseCount = Int16.Parse(this._textBoxUseLimit.Text);
                }
                else
                {
                    this._card.UseCount = Int16.MinValue;
                }

                if (this._comboBoxAntipassbackLocation.Items.Count > 0 && this._checkBoxAnitpassbackLocation.Checked)
                {
                    // The selected value's string form is parsed as a short, so it must be
                    // numeric.
                    this._card.AntiPassbackLocation = Int16.Parse(this._comboBoxAntipassbackLocation.SelectedValue.ToString());
                }
                else
                {
                    this._card.AntiPassbackLocation = Int16.MinValue;
                }

                // Access supports this -- but for now, we just set the temp levels to a zoroed out value
                this._card.TemporaryUpgradeStartDate = new DateTime(2007, 1, 1);
                // Start and end are the same fixed date, so the span below is zero and
                // TemporaryUpgradeDays is always 0.
                this._card.TemporaryUpgradeEndDate = new DateTime(2007, 1, 1);

                TimeSpan tUSpan = this._card.TemporaryUpgradeEndDate.Subtract(this._card.TemporaryUpgradeStartDate);
                this._card.TemporaryUpgradeDays = (Int16)tUSpan.Days;

                // DateTime.MinValue marks an unset date for activation, deactivation, vacation end
                // and issue date.
                this._card.ActivationDate = this._checkBoxActivationDate.Checked
                                                ? this._dateTimePickerActivationDate.Value
                                                : DateTime.MinValue;

                // The Design product reads a separate pair of deactivation controls from the other
                // products.
                if (IAProductVersion.Design == AppContext.One.Settings.InstalledProduct)
                {
                    this._card.DeactivationDate = this._checkBoxDesignDeactivationDate.Checked ? this._dateTimePickerDesignDeactivationDate.Value : DateTime.MinValue;
                }
				else
                {
                    this._card.DeactivationDate = this._checkBoxDeactivationDate.Checked
                                                  ? this._dateTimePickerDeactivationDate.Value
                                                  : DateTime.MinValue;
                }

                // An unticked vacation start falls back to the same fixed date used for temporary
                // upgrades, while an unticked end uses DateTime.MinValue.
                this._card.VacationStartDate = this._checkBoxVacationStartDate.Checked
                                                   ? this._dateTimePickerVacationStartDate.Value
                                                   : new DateTime(2007, 1, 1);
                this._card.VacationEndDate = this._checkBoxVacationEndDate.Checked
                                                 ? this._dateTimePickerVacationEndDate.Value
                                                 : DateTime.MinValue;

                // Vacation days are counted only when both dates are ticked. Span.Days drops
                // partial days, so a start on day 10 and an end 4 days 23 hours later gives 4.
                if (this._checkBoxVacationStartDate.Checked && this._checkBoxVacationEndDate.Checked)
                {
                    TimeSpan span = this._card.VacationEndDate.Subtract(this._card.VacationStartDate);
                    this._card.VacationDays = (Int16)span.Days;
                }
                else
                {
                    this._card.VacationDays = 0;
                }

                this._card.Flags = this.GetUserFlag();

                // The old collection is cleared before the property is pointed at the freshly
                // built list.
                this._card.AccessGroups.Clear();
                this._card.AccessGroups = this.AssignedAccessGroups();

                // Both arrays are rebuilt on each refresh. UserLevelValue[i] stays 0 for an empty
                // slot or for an ID that has no entry in the map.
                this._card.UserLevels = new short[7];
                this._card.UserLevelValue = new short[7];
                for (int i = 0; i < 7; i++)
                {
                    this._card.UserLevels[i] = (short)this._dataGridUserLevels.Rows[i].Cells[1].Value;

                    if ((short)this._dataGridUserLevels.Rows[i].Cells[1].Value != 0)
                    {
                        // Linear scan of the map for the slot's ID. With the map above, a slot
                        // holding ID 15 stores value 1 and a slot holding ID 16 stores 16.
                        foreach (var entry in UserLevelSelection)
                        {
                            if (entry.Key == (short)this._dataGridUserLevels.Rows[i].Cells[1].Value)
                            {
                                this._card.UserLevelValue[i] = entry.Value;
                            }
                        }
                    }
                }

                this._card.AcrAssignments = this.AssignedAcrs();

                this._card.ExtraField1 = this._textBoxExtraField1.Text.Trim();
                this._card.ExtraField2 = this._textBoxExtraField2.Text.Trim();
                this._card.ExtraField3 = this._textBoxExtraField3.Text.Trim();

                this._card.IssueDate = this._checkBoxIssueDate.Checked
                                           ? this._dateTimePickerIssueDate.Value
                                           : DateTime.MinValue;

                this._card.BadgeType = BadgeType.Read(this._comboBoxBadgeType.Text);

                // When nothing is selected, the card function defaults to Main.
                this._card.NdeCardFunction = _comboBoxNdeCardFunction.SelectedItem == null
                                                 ? CardFunction.Main
                                                 : ((KeyValuePair<string, CardFunction>)_comboBoxNdeCardFunction.SelectedItem).Value;

                int ndeSiteCode;
                // The site code changes only when the text parses and differs from the card's
                // value; the new value is also written to the site-code config value. Unparseable
                // text leaves the card's site code unchanged.
                if (int.TryParse(this._comboBoxNdeSiteCode.Text, out ndeSiteCode)
                    && (this._card.SiteCode != ndeSiteCode))
                {
                    ConfigValue.WriteValue(SiteCodeConfigValue, ndeSiteCode);
                    this._card.SiteCode = ndeSiteCode;
                }

                Int32 engageIssueCode;
                {
                    // Unlike the site code, empty or unparseable text clears the Engage issue code
                    // to null. A parsed value is written to the card and to config only when it
                    // differs.
                    if (int.TryParse(this._comboBoxEngageIssueCode.Text, out engageIssueCode))
                    {
                        if (this._card.EngageIssueCode != engageIssueCode)
                        {
                            ConfigValue.WriteValue(EngageIssueCodeConfigValue, engageIssueCode);
                            this._card.EngageIssueCode = engageIssueCode;
                        }
                    }
                    else
                    {
                        this._card.EngageIssueCode = null;
                    }

                    // The format is compared and persisted only when a selection exists; an empty
                    // selection keeps the card's current format.
                    if (this._comboBoxNdeCardFormat.SelectedValue != null &&
                        this._card.NdeCardFormat != (LockCardFormat)this._comboBoxNdeCardFormat.SelectedValue)
                    {
                        ConfigValue.WriteValue(NdeCardFormatConfigValue, (Int16)this._comboBoxNdeCardFormat.SelectedValue);
                        this._card.NdeCardFormat = (LockCardFormat)this._comboBoxNdeCardFormat.SelectedValue;
                    }

                    // Commands are rebuilt from `_commandData` on every refresh, so rows removed
                    // from that list also disappear from the card.
                    this._card.Commands.Clear();
                    foreach (var command in _commandData)
                    {
                        this._card.Commands.Add(command.Command.ToDbObject());
                    }

                }
            }
            catch (Exception ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Design and Enterprise read the design number box, but only while it is visible; every
        /// other case reads the standard box. Convert.ToInt64 throws on empty or non-numeric text,
        /// which the caller's catch block handles.
        /// </summary>
        private long GetCardNumber()
        {
            long cardNumber;

            IAProductVersion activeLicense = AppContext.One.Settings.InstalledProduct;
            if ((IAProductVersion.Design == activeLicense || IAProductVersion.Enterprise == activeLicense)
                && this._textBoxDesignCardNumber.Visible)
            {

                cardNumber = Convert.ToInt64(this._textBoxDesignCardNumber.Text);
            }
            else
            {
                cardNumber = Convert.ToInt64(this._textBoxCardNumber.Text);
            }

            return cardNumber;
        }

        /// <summary>
        /// Empty text yields null, so no encoded data is stored. Otherwise the text is converted to
        /// Base64 using the entry settings' number format and byte order.
        /// </summary>
        private string GetCardEncodedData()
        {
            if (string.IsNullOrEmpty(_textBoxCardData.Text))
            {
                return null;
            }

            return CardNumberHelper.GetBase64FromEncodedData(
                this._textBoxCardData.Text,
                this._cardEntrySettings.NumberFormat,
                this._cardEntrySettings.ReverseByteOrder);
        }

        #endregion

        #region Private/Protected Methods

        #region Utilities

        /// <summary>
        /// Displays an error message informing the user that this cardholder is built from other objects
        /// the user does not have permission to view.
        /// </summary>
        /// <remarks>Also cancels and closes this dialog.</remarks>
        protected void HandleEncapsulatedViewPermissionError()
        {
            MessageBox.Show(ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_,
                            ResUI.Permission_Error,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error);

            // Setting Cancel before Close makes callers that check DialogResult see the dialog as
            // cancelled.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// If validation fails, selects a tab containing controls in error.
        /// </summary>
        private void SelectTabInError()
        {
            // Tab switching happens only when at least one of these five validators has failed.
            if (!this._validatorCardNumber.IsValid
                || !this._customValidatorNdeSiteCode.IsValid
                || !this._customValidatorEngageIssueCode.IsValid
                || !this._customValidatorCardNumber.IsValid
                || !this._customValidatorVacationEndDate.IsValid)
            {
                // The Design product never switches tabs here, and neither does a layout without
                // the card options tab.
                if (AppContext.One.Settings.InstalledProduct != IAProductVersion.Design
                    && this._tabControlCardInformation.TabPages.Contains(this._tabPageCardOptions))
                {
                    this._tabControlCardInformation.SelectedTab = this._tabPageCardOptions;

                    if (this._tabControlHardwareType.TabPages.Contains(this._tabPageNde))
                    {
                        // The NDE tab is chosen only for its own two validators. A card-number or
                        // vacation-date failure falls through to the Premisys tab.
                        if (!this._customValidatorNdeSiteCode.IsValid
                            || !this._customValidatorEngageIssueCode.IsValid)
                        {
                            this._tabControlHardwareType.SelectedTab = this._tabPageNde;
                            return;
                        }
                    }

                    // default to Access tab selection
                    if (this._tabControlHardwareType.TabPages.Contains(this._tabPagePremisys))
                    {
                        this._tabControlHardwareType.SelectedTab = this._tabPagePremisys;
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// Toggles visibility of datagrid rows based on the filter text and the list of ID's that
        /// the user has permission to view.
        /// </summary>
        private void ApplyFilter()
        {
            // A row is shown only when its group's name contains the filter text, ignoring case,
            // and its ID is also in the permitted set. Intersect also removes duplicate IDs.
            string filteredText = _ucFilterSearch.ControlText;

            IEnumerable<short> rowsToShowIds =
                _allAccessGroups.Where(
                    ag => ag.Node.Name.Contains(filteredText, StringComparison.InvariantCultureIgnoreCase))
                    .Select(ag => ag.Id)
                    .Intersect(_accessGroupPermissionFilterIds);


            // Each row is matched to the ID list through the value in the access-group ID column.
            SetRowVisibilityByIds(datagridAccessGroups.Rows.Cast<DataGridViewRow>(),
                                  colAccessGroupId.Index,
                                  rowsToShowIds);
        }

        #endregion

        /// <summary>
        /// Managed designer components are disposed only on an explicit Dispose call, not from a
        /// finalizer; the base form then releases its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
