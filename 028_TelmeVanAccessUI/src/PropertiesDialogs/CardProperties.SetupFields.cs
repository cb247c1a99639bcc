/*
 * Loads a card's stored values and the system's settings into the card properties dialog, and
 * converts some of the controls' state back into card values. SetupFields is the entry point. It
 * detaches the date-change handlers, fills the card number and any licensed Engage fields, and
 * then takes one of two branches: an existing card's values are copied into the controls, while a
 * new card gets defaults. After that it loads access groups, locks and NDE functions, reattaches
 * the handlers and removes tabs for features without a licence. SetupUserFlag and GetUserFlag
 * convert between a flag word and a set of checkboxes whose Tag holds each bit. The access group
 * grid is built from rows that start hidden, and AssignedAccessGroups reads the assignments back
 * from that grid.
 */
#region Using Statements

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using AccessUI;
using EngageCardFormats.Nde;
using TelmeVan;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.PropertiesDialogs;
using TelmeVan.AccessUI.Security;
using TelmeVan.Sydero;
using TelmeVan.Cardholders;
using TelmeVan.Common.Security;
using TelmeVan.LookupTables;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Access;
using TelmeVan.Premisys.Nde;
using TelmeVan.Security;
using TelmeVan.Types;
using TelmeVan.Utilities;
using DateTime = System.DateTime;
using File = System.IO.File;
using Path = System.IO.Path;
using Card = TelmeVan.AccessUI.Objects.Card;

#endregion

namespace TelmeVan.AccessUI.PropertiesDialogs     {    public partial class CardProperties : Form
    {
        [Localizable(false)]
        protected void SetupFields()
        {
            try
            {
              var now = DateTime.Now;
              // Drops the seconds and milliseconds so every default date in the dialog lands on a
              // whole minute; for example, 14:37:52.4 becomes 14:37:00.
              var rightNow = new DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute, 0);

              // The badge combo must be filled before either branch below, because both select an
              // item by index and rely on the blank entry at index 0.
              SetupBadgeTypes();

              // temporarily disable the date changing events while the data is loaded, to avoid date range checks updating input
              _dateTimePickerActivationDate.ValueChanged -= _dateTimePickerActivationDate_ValueChanged;
              // The checkbox handlers are detached together with the picker handler and reattached
              // only at the end of the try block, so an exception that the catch swallows leaves
              // all three detached.
              _checkBoxActivationDate.CheckedChanged -= _checkBoxActivationDate_CheckedChanged;
              _checkBoxDeactivationDate.CheckedChanged -= _checkBoxDeactivationDate_CheckedChanged;

              // With 64-bit-plus support, a new auto-numbered card is given the next number as an
              // editable suggestion; an existing card's number replaces it further down.
              if (_cardEntrySettings.Support64BitPlus)
              {
                if (_card.IsNewCard && _cardEntrySettings.IsAutoGeneratingCardNumber)
                {
                  long candidateCardNumber = _cardEntrySettings.NextCardNumber;
                  _textBoxCardNumber.Text = candidateCardNumber.ToString();
                }
              }
              else
              {
                DisplayCardNumberOnly();
              }

              // For a new card, each Engage default is read from a config value, with "0" used
              // when the value is missing; if the text does not parse, the card's own value is
              // used instead.
              if (AppContext.One.Settings.EngageIsLicensed)
              {
                int engageSiteCode;
                if (_card.IsNewCard && int.TryParse(ConfigValue.ReadValue(SiteCodeConfigValue, "0"), out engageSiteCode))
                {
                  //For new card, we have always a value in Config Values tble
                  SetupSiteCodeCombobox(engageSiteCode);
                }
                else
                {
                  //For other situation, load regularly
                  SetupSiteCodeCombobox(_card.SiteCode);
                }

                int engageCardIssueCode;
                if (_card.IsNewCard && int.TryParse(ConfigValue.ReadValue(EngageIssueCodeConfigValue, "0"), out engageCardIssueCode))
                {
                  //For new card, we have always a value in Config Values tble
                  SetupIssueCodeCombobox(engageCardIssueCode);
                }
                else
                {
                  //For other situation, load regularly
                  SetupIssueCodeCombobox(_card.EngageIssueCode);
                }

                short ndeCardFormat;
                // The config value is parsed as a short and cast to LockCardFormat, so any number
                // that parses is accepted, even one the enum does not name.
                if (_card.IsNewCard && short.TryParse(ConfigValue.ReadValue(NdeCardFormatConfigValue, "0"), out ndeCardFormat))
                {
                  //For new card, we have always a value in Config Values tble
                  LoadNdeCardFormats((LockCardFormat)ndeCardFormat);
                }
                else
                {
                  //For other situation, load regularly
                  LoadNdeCardFormats(_card.NdeCardFormat);
                }

              }

              // existing card
              if (!_card.IsNewCard)
              {
                // This sets every flag checkbox from the card's bits, but the PIN, use-limit and
                // anti-passback checkboxes are overwritten below by whether the card has a PIN, a
                // use count and a location.
                SetupUserFlag(_card.Flags);

                _textBoxCardNumber.Text = _card.CardNumber.ToString();
                // The stored data is Base64 and is converted into text in the configured number
                // format; a null or empty value leaves the box empty.
                _textBoxCardData.Text = !String.IsNullOrEmpty(_card.EncodedData) ? CardNumberHelper.GetEncodedDataFromBase64(_card.EncodedData, _cardEntrySettings.NumberFormat) : null;
                // An existing card's number and encoded data cannot be edited here.
                _textBoxCardNumber.ReadOnly = true;
                _textBoxCardData.ReadOnly = true;

                // Int16.MinValue marks "no value" for the issue code, the use count and the
                // anti-passback location, and DateTime.MinValue does the same for the dates.
                if (_card.IssueCode != Int16.MinValue)
                {
                  _textBoxIssueCode.Text = _card.IssueCode.ToString();
                }

                // This compares against String.Empty only, so a null PIN takes the first branch,
                // which checks the box and sets the text to null.
                if (_card.PIN != String.Empty)
                {
                  _checkBoxPinNumber.Checked = true;
                  _textBoxPinNumber.Enabled = true;
                  _textBoxPinNumber.Text = _card.PIN;
                }
                else
                {
                  _checkBoxPinNumber.Checked = false;
                  _textBoxPinNumber.Enabled = false;
                  _textBoxPinNumber.Text = String.Empty;
                }

                if (_card.UseCount != Int16.MinValue)
                {
                  _textBoxUseLimit.Text = _card.UseCount.ToString();
                  _checkBoxUseLimit.Checked = true;
                  _textBoxUseLimit.Enabled = true;
                }
                else
                {
                  _textBoxUseLimit.Text = String.Empty;
                  _checkBoxUseLimit.Checked = false;
                  _textBoxUseLimit.Enabled = false;
                }

                // When an activation date exists, it becomes the deactivation picker's MinDate, so
                // a deactivation earlier than activation can no longer be assigned without an
                // exception.
                bool activationDate = _card.ActivationDate != DateTime.MinValue;
                _checkBoxActivationDate.Checked = activationDate;
                _dateTimePickerActivationDate.Enabled = activationDate;

                if (activationDate)
                {
                  _dateTimePickerActivationDate.Value = _card.ActivationDate;
                  _dateTimePickerDeactivationDate.MinDate = _card.ActivationDate;
                }
                else
                {
                  // The picker is disabled, but it still needs a value. It uses the current
                  // minute, or the deactivation date when that is earlier; for example, a
                  // deactivation two days ago is shown as the activation date.
                  if (_card.DeactivationDate == DateTime.MinValue)
                  {
                    _dateTimePickerActivationDate.Value = rightNow;
                  }
                  else
                  {
                    _dateTimePickerActivationDate.Value = (rightNow.CompareTo(_card.DeactivationDate) < 0) ? rightNow : _card.DeactivationDate;
                  }
                }

                // The Design product keeps a set deactivation date in its own checkbox and picker
                // and leaves the regular picker disabled.
                if (IAProductVersion.Design == AppContext.One.Settings.InstalledProduct)
                {
                  if (_card.DeactivationDate == DateTime.MinValue)
                  {
                    // With the Design product, the card's deactivation is edited through the
                    // Design picker. The regular picker is only given a value inside its own
                    // range (its MinDate is the activation date set above) and is then disabled.
                    _dateTimePickerDeactivationDate.Value = (rightNow > _dateTimePickerDeactivationDate.MinDate) ? rightNow : _dateTimePickerDeactivationDate.MinDate;
                    _dateTimePickerDeactivationDate.Enabled = false;
                  }
                  else
                  {
                    _checkBoxDesignDeactivationDate.Checked = true;
                    _dateTimePickerDesignDeactivationDate.Value = _card.DeactivationDate;
                  }
                }
                else
                {
                  // In every other product, the deactivation checkbox and picker follow whether
                  // the card has a deactivation date.
                  bool deactivationDate = _card.DeactivationDate != DateTime.MinValue;
                  _checkBoxDeactivationDate.Checked = deactivationDate;
                  _dateTimePickerDeactivationDate.Enabled = deactivationDate;

                  if (deactivationDate)
                  {
                    try
                    {
                      // DateTimePicker throws ArgumentOutOfRangeException when a value falls
                      // outside its MinDate and MaxDate, which happens here when the stored
                      // deactivation date comes before the activation date set above.
                      _dateTimePickerDeactivationDate.Value = _card.DeactivationDate;
                    }
                    catch
                    {
                      // With an activation date, the picker falls back to that date and the
                      // warning says the date is too small; without one, it falls back to the
                      // current minute and the warning says the date is corrupt.
                      if (activationDate)
                      {
                        // corrupt date in database - see KLD 148007
                        _dateTimePickerDeactivationDate.Value = _card.ActivationDate;
                        // The resource string receives the stored date in a long day, month and
                        // time format, followed by four line breaks as further arguments.
                        string err = String.Format(ResConstants.CardPropertiesDeactivationDateTooSmall,
                                                   _card.DeactivationDate.ToString("ddd MMMM d   yyyy h:mm tt", DateTimeFormatInfo.CurrentInfo),
                                                   Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine);
                        MessageBox.Show(err, ResConstants.CardPropertiesDeactivationDateWarning,
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning);
                      }
                      else
                      {
                        _dateTimePickerDeactivationDate.Value = rightNow;
                        string err = String.Format(ResConstants.CardPropertiesDeactivationDateCorrupt,
                                                   _card.DeactivationDate.ToString("ddd MMMM d   yyyy h:mm tt", DateTimeFormatInfo.CurrentInfo),
                                                   Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine);
                        MessageBox.Show(err, ResConstants.CardPropertiesDeactivationDateWarning,
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning);
                      }
                    }
                  }
                  else
                  {
                    // This takes the later of the current minute and MinDate so the assignment
                    // stays in range; for example, with activation set for tomorrow, MinDate is
                    // tomorrow and the picker shows tomorrow.
                    _dateTimePickerDeactivationDate.Value = (rightNow > _dateTimePickerDeactivationDate.MinDate) ? rightNow : _dateTimePickerDeactivationDate.MinDate;
                  }
                }

                // Without a temporary upgrade start date, the picker shows the current minute and
                // is disabled.
                if (_card.TemporaryUpgradeStartDate != DateTime.MinValue)
                {
                  _dateTimePickerTemporaryUpgradeDate.Value = _card.TemporaryUpgradeStartDate;
                }
                else
                {
                  _dateTimePickerTemporaryUpgradeDate.Value = rightNow;
                  _dateTimePickerTemporaryUpgradeDate.Enabled = false;
                }

                // The temporary upgrade end works the same way: a missing date shows the current
                // minute in a disabled picker.
                if (_card.TemporaryUpgradeEndDate != DateTime.MinValue)
                {
                  _dateTimePickerTemporaryUpgradeDays.Value = _card.TemporaryUpgradeEndDate;
                }
                else
                {
                  _dateTimePickerTemporaryUpgradeDays.Value = rightNow;
                  _dateTimePickerTemporaryUpgradeDays.Enabled = false;
                }

                // Both the fixed date in this condition and DateTime.MinValue count as "no
                // vacation start".
                if (_card.VacationStartDate != new DateTime(2007, 1, 1) && _card.VacationStartDate != DateTime.MinValue)
                {
                  _checkBoxVacationStartDate.Checked = true;
                  _dateTimePickerVacationStartDate.Enabled = true;
                  if (_card.VacationStartDate < _dateTimePickerVacationStartDate.MinDate)
                  {
                    // A start earlier than the picker's MinDate is raised to MinDate on the card
                    // object itself, not only in the control, so saving the card keeps the changed
                    // value.
                    _card.VacationStartDate = _dateTimePickerVacationStartDate.MinDate;
                  }
                  _dateTimePickerVacationStartDate.Value = _card.VacationStartDate;
                }
                else
                {
                  _checkBoxVacationStartDate.Checked = false;
                  // With no start date, the disabled picker shows the vacation end date if there
                  // is one, and otherwise the current minute.
                  _dateTimePickerVacationStartDate.Value = (_card.VacationEndDate != DateTime.MinValue) ? _card.VacationEndDate : rightNow;
                  _dateTimePickerVacationStartDate.Enabled = false;
                }

                if (_card.VacationEndDate != DateTime.MinValue)
                {
                  if (_card.VacationEndDate < _dateTimePickerVacationEndDate.MinDate)
                  {
                    // As with the start, an end date below MinDate is raised to MinDate and
                    // written back to the card.
                    _card.VacationEndDate = _dateTimePickerVacationEndDate.MinDate;
                  }
                  _checkBoxVacationEndDate.Checked = true;
                  _dateTimePickerVacationEndDate.Value = _card.VacationEndDate;
                  _dateTimePickerVacationEndDate.Enabled = true;
                }
                else
                {
                  _checkBoxVacationEndDate.Checked = false;
                  // This depends on the start picker having been set above; for example, a start
                  // of today at 14:37 gives an end of tomorrow at 14:37.
                  _dateTimePickerVacationEndDate.Value = _dateTimePickerVacationStartDate.Value.AddDays(1);
                  _dateTimePickerVacationEndDate.Enabled = false;
                }

                // SetupAPBLocations fills the combo with the access areas' string forms, so the
                // card's location is then shown by setting Text to its number.
                SetupAPBLocations(_card.AntiPassbackLocation);

                // The location is shown only when there are areas to choose from and the card has
                // a location; otherwise both the combo and its checkbox are turned off.
                if (_comboBoxAntipassbackLocation.Items.Count > 0 && _card.AntiPassbackLocation != Int16.MinValue)
                {
                  _comboBoxAntipassbackLocation.Text = _card.AntiPassbackLocation.ToString();
                  _checkBoxAnitpassbackLocation.Checked = true;
                }
                else
                {
                  _comboBoxAntipassbackLocation.Enabled = false;
                  _checkBoxAnitpassbackLocation.Checked = false;
                }

                // The Design tab shows the same card number, but it cannot be edited there for an
                // existing card.
                _textBoxDesignCardNumber.Text = _card.CardNumber.ToString();
                _textBoxDesignCardNumber.Enabled = false;
                // A badge description that is missing or not in the list becomes the empty string,
                // and IndexOf then finds the blank entry at index 0.
                string badgeTypeDescription = (_card.BadgeType != null && _card.BadgeType.Description != null && _comboBoxBadgeType.Items.Contains(_card.BadgeType.Description)) ? _card.BadgeType.Description : String.Empty;
                _comboBoxBadgeType.SelectedIndex = _comboBoxBadgeType.Items.IndexOf(badgeTypeDescription);
                _textBoxExtraField1.Text = _card.ExtraField1;
                _textBoxExtraField2.Text = _card.ExtraField2;
                _textBoxExtraField3.Text = _card.ExtraField3;

                // When no issue date is stored, the picker holds the current time (seconds
                // included) and is disabled.
                if (_card.IssueDate == DateTime.MinValue)
                {
                  _dateTimePickerIssueDate.Value = DateTime.Now;
                  _dateTimePickerIssueDate.Enabled = false;
                  _checkBoxIssueDate.Checked = false;
                }
                else
                {
                  _dateTimePickerIssueDate.Enabled = true;
                  _checkBoxIssueDate.Checked = true;
                  _dateTimePickerIssueDate.Value = _card.IssueDate;
                }

                // Focus goes to the issue code because the card number box is read-only.
                _textBoxIssueCode.Select();
              }
              // new card
              else
              {
                
                  // A new card starts from a fixed default flag word, which SetupUserFlag turns
                  // into checkbox states.
                  SetupUserFlag(115);
                  SetupAPBLocations(_card.AntiPassbackLocation);
                  // This overrides the combo being enabled by SetupAPBLocations, so a new card's
                  // location stays off until the user turns it on.
                  _comboBoxAntipassbackLocation.Enabled = false;

                  _textBoxUseLimit.Enabled = false;

                  _textBoxPinNumber.Enabled = false;

                  _dateTimePickerActivationDate.Enabled = false;

                  _dateTimePickerDeactivationDate.Enabled = false;

                  _dateTimePickerVacationStartDate.Enabled = false;

                  _dateTimePickerVacationEndDate.Enabled = false;

                  _dateTimePickerTemporaryUpgradeDate.Enabled = false;

                  _dateTimePickerTemporaryUpgradeDays.Enabled = false;


                  // Every date picker is seeded with the current minute even though it is
                  // disabled, and the vacation end is placed one day after the start.
                  _dateTimePickerActivationDate.Value = rightNow;
                  _dateTimePickerDeactivationDate.Value = rightNow;
                  _dateTimePickerTemporaryUpgradeDate.Value = rightNow;
                  _dateTimePickerTemporaryUpgradeDays.Value = rightNow;
                  _dateTimePickerVacationStartDate.Value = rightNow;
                  _dateTimePickerVacationEndDate.Value = _dateTimePickerVacationStartDate.Value.AddDays(1);
                  _dateTimePickerIssueDate.Value = DateTime.Now;
                  _dateTimePickerIssueDate.Enabled = false;

                  // Index 0 is the blank badge type added by SetupBadgeTypes.
                  _comboBoxBadgeType.SelectedIndex = 0;

                  // The number can be typed when 64-bit-plus support is on or when the card has no
                  // real number yet (a negative value); otherwise the given number is shown
                  // read-only.
                  if (_cardEntrySettings.Support64BitPlus || _card.CardNumber < 0)
                  {

                    // The Design product takes the number in its own text box; other products use
                    // the main card number box.
                    if (IAProductVersion.Design == AppContext.One.Settings.InstalledProduct )
                    {
                      _textBoxDesignCardNumber.ReadOnly = false;
                      _textBoxDesignCardNumber.Select();
                    }
                    else
                    {
                      _textBoxCardNumber.ReadOnly = false;
                      _textBoxCardNumber.Select();
                    }
                  }
                  else
                  {
                    if (IAProductVersion.Design == AppContext.One.Settings.InstalledProduct)
                    {
                      _textBoxDesignCardNumber.Text = _card.CardNumber.ToString();
                      _textBoxDesignCardNumber.ReadOnly = true;
                    }
                    else
                    {
                      _textBoxCardNumber.Text = _card.CardNumber.ToString();
                      _textBoxCardData.Text = !String.IsNullOrEmpty(_card.EncodedData) ? CardNumberHelper.GetEncodedDataFromBase64(_card.EncodedData, _cardEntrySettings.NumberFormat) : null;                      
                      _textBoxCardNumber.ReadOnly = true;
                      _textBoxCardData.ReadOnly = true;
                    }
                  }
                  
              }

              // With no access areas, the anti-passback checkbox cannot be used at all.
              if (_comboBoxAntipassbackLocation.Items.Count == 0)
                _checkBoxAnitpassbackLocation.Enabled = false;

                // If the card has an anti-passback location and the user lacks Select permission
                // on that access area, the access groups and user levels are not loaded.
                bool userHasPermission = true;
                if (_card.AntiPassbackLocation != Int16.MinValue)
                    userHasPermission = GroupSecurity.UserHasObjectPermission((int)_card.AntiPassbackLocation, typeof(AccessArea).ToString(), AccessPermissionType.Select);

              if (userHasPermission)
              {
                  SetupAccessGroups();
                  SetupUserLevels();
              }

              // The NDE lock grid is loaded only when NDE lock or resident door licences exist.
              if (AppContext.One.TotalNdeLockLicenses > 0 || AppContext.One.TotalResidentDoorLicenses > 0)
              {
                LoadNdeLocksInGrid();
              }
              // restore events
              _dateTimePickerActivationDate.ValueChanged += _dateTimePickerActivationDate_ValueChanged;
              _checkBoxActivationDate.CheckedChanged += _checkBoxActivationDate_CheckedChanged;
              _checkBoxDeactivationDate.CheckedChanged += _checkBoxDeactivationDate_CheckedChanged;

              //Load NDE Card Functions
              _comboBoxNdeCardFunction.DataSource =  new BindingSource(SyderoLookup.NdeFunctions, null);
              // Each entry is shown by its Key and stores its Value, which is compared with the
              // card's NDE function.
              _comboBoxNdeCardFunction.DisplayMember = "Key";
              _comboBoxNdeCardFunction.ValueMember = "Value";
              // When no entry matches, FirstOrDefault returns the default entry, IndexOf returns
              // -1 unless that entry is in the list, and the combo is left with no selection.
              _comboBoxNdeCardFunction.SelectedIndex =  _comboBoxNdeCardFunction.Items.IndexOf(SyderoLookup.NdeFunctions.FirstOrDefault(s => s.Value == _card.NdeCardFunction));

              if (!AppContext.One.Settings.EngageIsLicensed)
              {
                // Without an Engage licence, the NDE hardware tab and the lock access group tab
                // are removed from the dialog.
                _tabControlHardwareType.TabPages.Remove(_tabPageNde);
                _tabControlAccessGroupType.TabPages.Remove(_tabPageLockAccessGroupAssignments);
              }

              // The resident access tab is removed when there are no resident door licences;
              // otherwise its credential commands are loaded.
              if (AppContext.One.Settings.TotalResidentDoorLicenses <= 0)
              {
                _tabControlAccessGroupType.TabPages.Remove(_tabPageResidentAccess);
              }
              else
              {
                LoadCredentialCommands();
              }

            }
            catch (Exception exception)
            {
                // The handler decides whether to rethrow; when it returns false, the dialog stays
                // open with only the fields loaded before the error.
                if ( AppContext.One.ExHandler.Handle(exception) ) throw;
            }
        }

		/// <summary>
		/// Fills the badge combo with a blank entry followed by each badge type's description, so
		/// index 0 always means "no badge type".
		/// </summary>
		private void SetupBadgeTypes()
	    {
			// Load the badge types
		  var badgeTypes = TelmeVan.Cardholders.BadgeType.Enumerate();

		  // Items cannot be changed while a DataSource is bound, so the binding is cleared before
		  // the items are.
		  _comboBoxBadgeType.DataSource = null;
		  _comboBoxBadgeType.Items.Clear();

			// First is blank in case they don't want a user defined badge type
		  _comboBoxBadgeType.Items.Add(string.Empty);

			// Assign the BadgeType descriptions
		  foreach( TelmeVan.Cardholders.BadgeType badge in badgeTypes )
			  _comboBoxBadgeType.Items.Add( badge.Description );
	    }

        /// <summary>
        /// Lays out the Design tab with the card number and deactivation controls hidden. The badge
        /// type takes the card number's place, and each row below is placed directly under the
        /// bottom of the control above it.
        /// </summary>
        private void UpdateDesignFieldTab()
        {
            // Move the items up on the Design Tab
            Point badgeTypeLocation = _labelDesignCardNumber.Location;
            // Both positions are saved before the controls are hidden so the badge label and combo
            // can move into them.
            Point comboBoxLocation = _textBoxDesignCardNumber.Location;

            // Hide Card Number Items
            _labelDesignCardNumber.Visible = false;
            _textBoxDesignCardNumber.Visible = false;

        // Hide Deactivation Date Items
            _labelDesignDeactivationDate.Visible = false;
            _checkBoxDesignDeactivationDate.Visible = false;
            _dateTimePickerDesignDeactivationDate.Visible = false;

        // Move Badge Type
            _labelBadgeType.Location = badgeTypeLocation;
            // The order matters: each Y below is computed from the control moved just before it;
            // for example, a combo at Y 40 with height 21 puts the issue date row at Y 61.
            _comboBoxBadgeType.Location = comboBoxLocation;

            // Issue Date Move Details
            int issueYLocation = _comboBoxBadgeType.Location.Y + _comboBoxBadgeType.Size.Height;

            _labelIssueDate.Location = new Point(_labelIssueDate.Location.X, issueYLocation);
            // The checkbox is placed 3 pixels below the label and picker in the same row.
            _checkBoxIssueDate.Location = new Point(_checkBoxIssueDate.Location.X, issueYLocation + 3);
            _dateTimePickerIssueDate.Location = new Point(_dateTimePickerIssueDate.Location.X, issueYLocation);

            // Extra Field 1
            int extraField1YLocation = _dateTimePickerIssueDate.Location.Y + _dateTimePickerIssueDate.Size.Height;

            _labelExtraField1.Location = new Point(_labelExtraField1.Location.X, extraField1YLocation);
            _textBoxExtraField1.Location = new Point(_textBoxExtraField1.Location.X, extraField1YLocation);

            // Extra Field 2
            int extraField2YLocation = _textBoxExtraField1.Location.Y + _textBoxExtraField1.Size.Height;

            _labelExtraField2.Location = new Point(_labelExtraField2.Location.X, extraField2YLocation);
            _textBoxExtraField2.Location = new Point(_textBoxExtraField2.Location.X, extraField2YLocation);

            // Extra Field 3
            int extraField3YLocation = _textBoxExtraField2.Location.Y + _textBoxExtraField2.Size.Height;

            _labelExtraField3.Location = new Point(_labelExtraField3.Location.X, extraField3YLocation);
            _textBoxExtraField3.Location = new Point(_textBoxExtraField3.Location.X, extraField3YLocation);
        }

        /// <summary>
        /// Fills the anti-passback combo with the string form of every access area in the system
        /// database and selects the first one. The database context is disposed as soon as the
        /// query has been read.
        /// </summary>
        private void SetupAPBLocations(int ABPLoc)
        {
            _comboBoxAntipassbackLocation.Items.Clear();
            using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var accessAreas = from areas in ctx.AccessAreas
                                  select areas;
                foreach (var accessArea in accessAreas)
                {
                    _comboBoxAntipassbackLocation.Items.Add(accessArea.ToString());
                }
            }

            // With no areas, the combo is disabled; SetupFields then also disables its checkbox.
            if (_comboBoxAntipassbackLocation.Items.Count > 0)
            {
                _comboBoxAntipassbackLocation.SelectedIndex = 0;
                // For cards that are not new, an attempt is made to select the card's location on
                // top of the default first item.
                if (_card.SaveState != Card.SaveStateType.New)
                    _comboBoxAntipassbackLocation.SelectedValue = int.Parse(_card.AntiPassbackLocation.ToString());

                _comboBoxAntipassbackLocation.Enabled = true;
            }
            else
            {
                _comboBoxAntipassbackLocation.Enabled = false;
            }
        }

     
        /// <summary>
        /// Maps the first eight AdbcFlag lookup entries onto eight checkboxes and stores each
        /// entry's ID in the checkbox's Tag for GetUserFlag. A box is checked when its bit is set,
        /// except for the PIN, anti-passback location and use-limit boxes, which are checked when
        /// their bit is clear.
        /// </summary>
        private void SetupUserFlag( short currentUserFlag )
        {
            try
            {
                _checkBoxActive.Tag = LookupTable.AdbcFlag[0].ID;
                // A bit counts as set when ANDing it with the flag gives a non-zero result; for
                // example, a flag of 6 with an ID of 2 gives 2, so the box is checked.
                _checkBoxActive.Checked =  ( currentUserFlag & Convert.ToInt16(LookupTable.AdbcFlag[0].ID) ) > 0;

                _checkBoxOneFreePass.Tag = LookupTable.AdbcFlag[1].ID;
                _checkBoxOneFreePass.Checked =  ( currentUserFlag & Convert.ToInt16(LookupTable.AdbcFlag[1].ID) ) > 0;

                _checkBoxAntipassbackExempt.Visible = true;
                _checkBoxAntipassbackExempt.Tag = LookupTable.AdbcFlag[2].ID;
                _checkBoxAntipassbackExempt.Checked =  ( currentUserFlag & Convert.ToInt16(LookupTable.AdbcFlag[2].ID) ) > 0;

                _checkBoxAdaTiming.Visible = true;
                _checkBoxAdaTiming.Tag = LookupTable.AdbcFlag[3].ID;
                _checkBoxAdaTiming.Checked =  ( currentUserFlag & Convert.ToInt16(LookupTable.AdbcFlag[3].ID) ) > 0;

                _checkBoxPinNumber.Visible = true;
                _checkBoxPinNumber.Tag = LookupTable.AdbcFlag[4].ID;
                // This box is inverted: it is checked when the bit is clear.
                _checkBoxPinNumber.Checked =  ( currentUserFlag & Convert.ToInt16(LookupTable.AdbcFlag[4].ID) ) <= 0;

                _checkBoxAnitpassbackLocation.Visible = true;
                _checkBoxAnitpassbackLocation.Tag = LookupTable.AdbcFlag[5].ID;
                _checkBoxAnitpassbackLocation.Checked =  ( currentUserFlag & Convert.ToInt16(LookupTable.AdbcFlag[5].ID) ) <= 0;

                _checkBoxUseLimit.Visible = true;
                _checkBoxUseLimit.Tag = LookupTable.AdbcFlag[6].ID;
                _checkBoxUseLimit.Checked =  ( currentUserFlag & Convert.ToInt16(LookupTable.AdbcFlag[6].ID) ) <= 0;

                _checkBoxNoUpdateUseCount.Visible = true;
                _checkBoxNoUpdateUseCount.Tag = LookupTable.AdbcFlag[7].ID;
                _checkBoxNoUpdateUseCount.Checked =( currentUserFlag & Convert.ToInt16(LookupTable.AdbcFlag[7].ID) ) > 0;
            }
            catch (Exception exception)
            {
                if ( AppContext.One.ExHandler.Handle(exception) ) throw;
            }
        }

        /// <summary>
        /// Rebuilds the flag word from the checkbox states, using the same bit per box as
        /// SetupUserFlag. The three inverted boxes add their bit when unchecked, so an unchanged
        /// dialog returns the same bits for these eight entries.
        /// </summary>
        private short GetUserFlag()
        {
            int userFlag = 0;

            try
            {
                if( _checkBoxOneFreePass.Checked ) userFlag |= Convert.ToInt32(_checkBoxOneFreePass.Tag);

                if( _checkBoxActive.Checked ) userFlag |= Convert.ToInt32(_checkBoxActive.Tag);

                if( _checkBoxAdaTiming.Checked ) userFlag |= Convert.ToInt32(_checkBoxAdaTiming.Tag);

                if( !_checkBoxAnitpassbackLocation.Checked ) userFlag |= Convert.ToInt32(_checkBoxAnitpassbackLocation.Tag);

                if( !_checkBoxUseLimit.Checked ) userFlag |= Convert.ToInt32(_checkBoxUseLimit.Tag);

                if( _checkBoxNoUpdateUseCount.Checked ) userFlag |= Convert.ToInt32(_checkBoxNoUpdateUseCount.Tag);

                if( !_checkBoxPinNumber.Checked ) userFlag |= Convert.ToInt32(_checkBoxPinNumber.Tag);

                if( _checkBoxAntipassbackExempt.Checked ) userFlag |= Convert.ToInt32( _checkBoxAntipassbackExempt.Tag );
            }
            catch (Exception exception)
            {
                if ( AppContext.One.ExHandler.Handle(exception) ) throw;
            }
          // This conversion is outside the try block, so combined bits above Int16.MaxValue throw
          // OverflowException to the caller. After a handled exception, the bits collected so far
          // are returned.
          return Convert.ToInt16( userFlag );
        }

        /// <summary>
        /// Builds one grid row with three cells: the assigned checkbox, the group name and the
        /// group ID. The row starts hidden and is made visible later according to the user's
        /// permissions.
        /// </summary>
        private static DataGridViewRow CreateDataGridRowFromAccessGroup(AccessGroup accessGroup, bool assigned, DataGridViewCellStyle textBoxCellStyle, bool isReadOnly = false)
        {
          DataGridViewRow currentRow = new DataGridViewRow { Visible = false, ReadOnly = isReadOnly };
          currentRow.Cells.Add(new DataGridViewCheckBoxCell { Value = assigned });
          currentRow.Cells.Add(new DataGridViewTextBoxCell { Value = accessGroup.Node.Name, Style = textBoxCellStyle });
          currentRow.Cells.Add(new DataGridViewTextBoxCell { Value = accessGroup.AccessGroup_ID, Style = textBoxCellStyle });

          return currentRow;
        }
        /// <summary>
        /// Fills the access group grid with one row per known group. The check mark reflects the
        /// card's current assignments, and only groups the user may select are visible; the rows
        /// are then sorted by name.
        /// </summary>
        private void SetupAccessGroups()
        {
          try
          {
            datagridAccessGroups.Rows.Clear();

            var rowsArray = _allAccessGroups
              .Select(accessGroup =>
              {
                bool hasPermissionForAccessGroup = SecurityPermissionHelper.UserHasComponentPermissionForAccessGroup(accessGroup.AccessGroup_ID, AccessPermissionType.Select);
                // Permitted IDs are appended to a field that is not cleared here, so calling this
                // method again adds the same IDs again.
                if (hasPermissionForAccessGroup) { _accessGroupPermissionFilterIds.Add(accessGroup.AccessGroup_ID); }

                // A new card has no assignments, so its card access groups are not consulted.
                bool isAccessGroupAssigned = !_card.IsNewCard && (_card.AccessGroups.FirstOrDefault(ag => ag.AccessGroupID == accessGroup.AccessGroup_ID) != null);

                return CreateDataGridRowFromAccessGroup(accessGroup, isAccessGroupAssigned, AccessGroupTextBoxCellStyle);
              })
              .ToArray();

            // Visibility is set before the rows are added to the grid; hidden rows stay in the
            // grid, so assignments the user cannot see are kept.
            SetRowVisibilityByIds(rowsArray, colAccessGroupId.Index, _accessGroupPermissionFilterIds);

            datagridAccessGroups.Rows.AddRange(rowsArray);
            datagridAccessGroups.Sort(datagridAccessGroups.Columns[colAccessGroupName.Index], ListSortDirection.Ascending);
          }
          catch( Exception exception )
          {
            if ( AppContext.One.ExHandler.Handle(exception) ) throw;
          }
        }

        /// <summary>
        /// Makes a row visible only when its ID cell, read through its text and parsed as an Int16,
        /// is in the given ID list; a null ID cell throws.
        /// </summary>
        private static void SetRowVisibilityByIds(IEnumerable<DataGridViewRow> rows, int idColumnIndex, IEnumerable<Int16> ids)
        {
          rows.ToList().ForEach((r) => { r.Visible = ids.Contains(Convert.ToInt16(r.Cells[idColumnIndex].Value.ToString())); });
        }

        /// <summary>
        /// Collects every checked row, hidden ones included, as an AccessGroupGlobal built from the
        /// row's ID. These are unboxing casts, so the cells must hold a bool and an Int16 as such.
        /// </summary>
        private List<AccessGroupGlobal> AssignedAccessGroups()
        {
          List<AccessGroupGlobal> assignedAccessGroups = new List<AccessGroupGlobal>();

          foreach (DataGridViewRow row in datagridAccessGroups.Rows)
          {
            var isAssigned = (bool)row.Cells[colIsAssigned.Index].Value;

            if (isAssigned)
            {
              Int16 accessGroupId = (Int16)row.Cells[colAccessGroupId.Index].Value;
              assignedAccessGroups.Add(new AccessGroupGlobal(accessGroupId));
            }
          }

          return assignedAccessGroups;
        }
    }
}
