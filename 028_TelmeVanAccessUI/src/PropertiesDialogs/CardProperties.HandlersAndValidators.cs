/*
 * Event handlers and validators for the card properties dialog: they confirm or cancel the edit,
 * keep paired date pickers consistent, check card input, and filter grids. When OK is clicked, the
 * checks run in order: read-only shortcut, a required deactivation date when credential commands
 * are queued, the form validator (which fires the custom validators below), per-controller
 * access-group and card capacity checks, and finally card number and data uniqueness. Each failing
 * step sets DialogResult to None or leaves it unset, and only full success sets it to OK. The
 * static ApplyFilter hides grid rows whose visible text or link cells do not contain the search
 * text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Linq;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.ABForest;
using TelmeVan.AccessUI.CredentialCommands;
using TelmeVan.AccessUI.FrameworkInterface;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Cardholders;
using TelmeVan.Common;
using TelmeVan.CustomValidation;
using TelmeVan.Premisys;
using TelmeVan.Reports;
using TelmeVan.Types;
using TelmeVan.UserLevelData;
using TelmeVan.UserMessages;
using TelmeVan.Utilities;
using Card = TelmeVan.AccessUI.Objects.Card;
using TelmeVan.Access.Common;
using DataGridView = System.Windows.Forms.DataGridView;

namespace TelmeVan.AccessUI.PropertiesDialogs
{
    using SCP = TelmeVan.Premisys.SCP;
    public partial class CardProperties : Form
    {
        /// <summary>
        /// Leaving the search box reapplies the filter, and any exception goes to the application
        /// handler instead of escaping the event.
        /// </summary>
        private void _ucFilterSearch_CtrlLeave(object sender, EventArgs e)
        {
            try
            {
                ApplyFilter();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// The filter is reapplied on every text change, so rows update as the user types.
        /// </summary>
        private void _ucFilterSearch_CtrlTextChanged(object sender, EventArgs e)
        {
            ApplyFilter();
        }

        private void _buttonOk_Click(object sender, EventArgs e)
        {
            // A read-only dialog never saves, so OK acts like Cancel and skips all validation.
            if (_readOnly)
            {
                DialogResult = DialogResult.Cancel;
                return;
            }
            // Queued credential commands need a deactivation date. DialogResult None keeps the
            // modal dialog open after the button click.
            if (_commandData.Any() && !_checkBoxDeactivationDate.Checked && DialogResult != DialogResult.Cancel)    
            {
                MessageBox.Show(ResUI.DeactivationDateRequiredMessage, ResConstants.CardPropertiesDeactivationDateWarning, MessageBoxButtons.OK,MessageBoxIcon.Warning);
                DialogResult = DialogResult.None;
                return;
            }
            // Validate runs every registered validator, including the custom Validating handlers
            // in this file, before IsValid is read.
            _formValidator.Validate();

            if (_formValidator.IsValid)
            {
                // ValidatorAccessGroups can also return true after the user accepts the capacity
                // warnings. In that case the card is kept but marked not to download.
                if (ValidatorAccessGroups())
                {
                    var cardNumber = GetCardNumber();
                    var cardEncodedData = GetCardEncodedData();
                    // DialogResult becomes OK only inside ValidateCardIsNotInUse, when the card
                    // passes the uniqueness rules.
                    ValidateCardIsNotInUse(cardNumber, cardEncodedData);
                }
                else
                {
                    _tabControlCardInformation.SelectedTab = _tabPageAccessGroups;
                }
            }
            else
            {
                // Brings the tab holding the first invalid field to the front so the error is
                // visible.
                SelectTabInError();
            }
        }

        /// <summary>
        /// Uniqueness only blocks new cards; an edited card always passes. Empty encoded data
        /// counts as unique and is not looked up.
        /// </summary>
        private void ValidateCardIsNotInUse(long cardNumber, string cardEncodedData)
        {
            var isCardNumberUnique = Cardholder.IsCardNumberUnique(cardNumber);
            var isCardEncodedDataUnique = string.IsNullOrEmpty(cardEncodedData) || Cardholder.IsCardEncodedDataUnique(cardEncodedData);

            if ((_card.SaveState == Card.SaveStateType.New && isCardNumberUnique && isCardEncodedDataUnique) ||
                (_card.SaveState != Card.SaveStateType.New))
            {
                // The next-number generator is advanced only after the card is accepted, using
                // this number and the configured generation method.
                Premisys.Card.SetNextCardNumber(cardNumber, _cardEntrySettings.GenerationMethod);
                RefreshFields();
                DialogResult = DialogResult.OK;
                return;
            }
            
            // A duplicate number is reported before duplicate data, so at most one message appears
            // even when both clash.
            if(!isCardNumberUnique)
                MessageBox.Show(ResConstants.CardNumberAlreadyInUse, ResConstants.CardAlreadyInUseCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            else
                if(!isCardEncodedDataUnique)
                    MessageBox.Show(ResConstants.CardDataAlreadyInUse, ResConstants.CardAlreadyInUseCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);

            // The Card Options tab is brought forward unless the installed product is SE.
            // DialogResult is left unchanged here.
            if (AppContext.One.Settings.InstalledProduct != IAProductVersion.SE)
                _tabControlCardInformation.SelectedTab = _tabPageCardOptions;
        }

        private void _buttonCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Moving an earlier deactivation value up to the activation value happens before MinDate
        /// is raised. For example, activation on day 10 and deactivation on day 5 leaves both on
        /// day 10 with MinDate at day 10.
        /// </summary>
        private void _dateTimePickerActivationDate_ValueChanged(object sender, EventArgs e)
        {
            if (DateTime.Compare(_dateTimePickerDeactivationDate.Value, _dateTimePickerActivationDate.Value) < 0)
            {
                _dateTimePickerDeactivationDate.Value = _dateTimePickerActivationDate.Value;

            }
            _dateTimePickerDeactivationDate.MinDate = _dateTimePickerActivationDate.Value;

        }

        /// <summary>
        /// The end picker's MinDate is the start plus one day. A start at 09:00 on day N gives a
        /// MinDate of 09:00 on day N+1.
        /// </summary>
        private void _dateTimePickerVacationStartDate_ValueChanged(object sender, EventArgs e)
        {
            if (DateTime.Compare(_dateTimePickerVacationEndDate.Value, _dateTimePickerVacationStartDate.Value) <
                0)
            {
                _dateTimePickerVacationEndDate.Value = _dateTimePickerVacationStartDate.Value;
            }
            _dateTimePickerVacationEndDate.MinDate = _dateTimePickerVacationStartDate.Value.AddDays(1);
        }

        private void _checkBoxPinNumber_CheckedChanged(object sender, EventArgs e)
        {
            if (_checkBoxPinNumber.Checked == true)
            {
                _textBoxPinNumber.Enabled = true;
            }
            else
            {
                // Unchecking also clears the PIN text, so a disabled box never keeps an old PIN.
                _textBoxPinNumber.Enabled = false;
                _textBoxPinNumber.Text = string.Empty;
            }
        }

        /// <summary>
        /// When activation is unchecked, the deactivation MinDate falls back to _minDate, which
        /// lifts the lower bound set by the activation ValueChanged handler.
        /// </summary>
        private void _checkBoxActivationDate_CheckedChanged(object sender, EventArgs e)
        {
            _dateTimePickerActivationDate.Enabled = _checkBoxActivationDate.Checked;
            if (_dateTimePickerActivationDate.Enabled)
            {
                DateTime dtNow = DateTime.Now;
                // The current time is truncated to the minute, so seconds are zero.
                _dateTimePickerActivationDate.Value = new DateTime(dtNow.Year, dtNow.Month, dtNow.Day, dtNow.Hour, dtNow.Minute, 0);
            }
            else
            {
                _dateTimePickerDeactivationDate.MinDate = _minDate;
            }
        }

        private void _checkBoxDeactivationDate_CheckedChanged(object sender, EventArgs e)
        {
            _dateTimePickerDeactivationDate.Enabled = _checkBoxDeactivationDate.Checked;

            if (!_dateTimePickerDeactivationDate.Enabled) return;
            var dtNow = DateTime.Now;
            
            // The default is now, truncated to the minute. If now is earlier than MinDate (for
            // example, activation set in the future), MinDate is used so the value stays in range.
            _dateTimePickerDeactivationDate.Value = dtNow < _dateTimePickerDeactivationDate.MinDate ? _dateTimePickerDeactivationDate.MinDate : new DateTime(dtNow.Year, dtNow.Month, dtNow.Day, dtNow.Hour, dtNow.Minute, 0);
        }

        private void _checkBoxDesignDeactivationDate_CheckedChanged(object sender, EventArgs e)
        {
            if (_checkBoxDesignDeactivationDate.Checked)
            {
                _dateTimePickerDesignDeactivationDate.Enabled = true;
                var sevenDays = new TimeSpan(7, 0, 0, 0);
                // An issue date still equal to its picker's MinDate counts as unset, so the seven
                // days are added to now (truncated to the minute) instead.
                if (_dateTimePickerIssueDate.Value == _dateTimePickerIssueDate.MinDate)
                {
                    var dtNow = DateTime.Now;
                    _dateTimePickerDesignDeactivationDate.Value = new DateTime(dtNow.Year, dtNow.Month, dtNow.Day, dtNow.Hour, dtNow.Minute, 0) + sevenDays;
                }
                else
                {
                    _dateTimePickerDesignDeactivationDate.Value = _dateTimePickerIssueDate.Value + sevenDays;
                }
            }
            else
            {
                _dateTimePickerDesignDeactivationDate.Enabled = false;
            }
        }

        private void _checkBoxVacationStartDate_CheckedChanged(object sender, EventArgs e)
        {
            if (_checkBoxVacationStartDate.Checked)
            {
                // The value is reset to now only when the picker goes from disabled to enabled.
                // Re-checking while it is already enabled keeps the user's value.
                if (_dateTimePickerVacationStartDate.Enabled == false)
                {
                    _dateTimePickerVacationStartDate.Enabled = true;
                    _dateTimePickerVacationStartDate.Value = DateTime.Now;
                }
            }
            else
            {
                _dateTimePickerVacationStartDate.Enabled = false;
            }
        }

        private void _checkBoxVacationEndDate_CheckedChanged(object sender, EventArgs e)
        {
            if (_checkBoxVacationEndDate.Checked)
            {
                if (_dateTimePickerVacationEndDate.Enabled == false)
                {
                    _dateTimePickerVacationEndDate.Enabled = true;
                    // A newly enabled end date defaults to one day after the current start value.
                    _dateTimePickerVacationEndDate.Value = _dateTimePickerVacationStartDate.Value.AddDays(1);
                }
            }
            else
            {
                _dateTimePickerVacationEndDate.Enabled = false;
            }

        }

        private void _checkBoxIssueDate_CheckedChanged(object sender, EventArgs e)
        {
            if (_checkBoxIssueDate.Checked)
            {
                _dateTimePickerIssueDate.Enabled = true;
                var dtNow = DateTime.Now;
                _dateTimePickerIssueDate.Value = new DateTime(dtNow.Year, dtNow.Month, dtNow.Day, dtNow.Hour, dtNow.Minute, 0);
            }
            else
            {
                _dateTimePickerIssueDate.Enabled = false;
                // Unchecking resets the issue date to the current time, seconds included.
                _dateTimePickerIssueDate.Value = _dateTimePickerIssueDate.Value = DateTime.Now;
            }
        }
     
        private void _checkBoxUseLimit_CheckedChanged(object sender, EventArgs e)
        {
            _textBoxUseLimit.Enabled = _checkBoxUseLimit.Checked;
            // The text is cleared on both check and uncheck, so enabling always starts from an
            // empty limit.
            _textBoxUseLimit.Text = string.Empty;
        }

        private void _dateTimePickerTemporaryUpgradeDate_ValueChanged(object sender, EventArgs e)
        {
            // The TemporaryUpgradeDays picker is pushed forward so it is never earlier than the
            // TemporaryUpgradeDate picker.
            if (_dateTimePickerTemporaryUpgradeDays.Value < _dateTimePickerTemporaryUpgradeDate.Value)
            {
                _dateTimePickerTemporaryUpgradeDays.Value = _dateTimePickerTemporaryUpgradeDate.Value;
            }
        }

        private void _checkBoxAnitpassbackLocation_CheckedChanged(object sender, EventArgs e)
        {
            _comboBoxAntipassbackLocation.Enabled = _checkBoxAnitpassbackLocation.Checked;
        }
        
        /// <summary>
        /// Each inner list holds the distinct controller IDs reached by one assigned access group,
        /// so the count is how many groups reach this controller. For example, three groups of
        /// which two reach controller 5, with a limit of 2, give 2 &lt;= 2 and pass.
        /// </summary>
        private static bool ValidateAccessGroupCountPerController(SCP scp, List<List<short>> affectedControllers, 
            CardDatabasesCache cardDatabases)
        {
            // CardDataBase_ID is nullable. Reading Value when it is null throws, and the caller's
            // catch turns that into a failed validation.
            var maxCount = cardDatabases.GetAccessLevelsPerCard(scp.CardDataBase_ID.Value);
            var controllerAccessGroupCounter =
                (from innerList in affectedControllers where innerList.Contains(scp.SCP_ID) select scp.SCP_ID).
                    ToList();
            
            return controllerAccessGroupCounter.Count() <= maxCount;
        }

        /// <summary>
        /// Passes at once while the controller is below its card limit. At or above the limit, this
        /// card adds one only if the controller does not already hold it. Limit 100 with 100 cards
        /// passes if the card is present, and fails (101) if it is not.
        /// </summary>
        private bool ValidateCardCountPerController(SCP scp, CardDatabasesCache cardDatabases)
        {
            var maxCount = cardDatabases.GetNumberOfCards(scp.CardDataBase_ID.Value);
            var existingCards = scp.CardCount();

            if (existingCards < maxCount)
                return true;

            if (!scp.ContainsCard(_card.CardNumber))
                existingCards++;

            return existingCards <= maxCount;
        }

        private List<SCP> AffectedControllers()
        {
            var affectedControllers = new List<SCP>();
            // Only rows whose IsAssigned cell is true contribute. The cast to bool throws if that
            // cell's value is null.
            foreach (DataGridViewRow row in datagridAccessGroups.Rows)
            {
                bool isAssigned = (bool)row.Cells[colIsAssigned.Index].Value;

                if (isAssigned)
                {
                    short agid = Convert.ToInt16(((DataGridViewTextBoxCell)row.
                        Cells[colAccessGroupId.Index]).Value);
                    var scps = (AccessGroup.Controllers(agid)).Distinct().ToList();

                    foreach (SCP scp in scps)
                    {
                        // Controllers are matched by SCP_ID rather than by object equality, so the
                        // same controller returned by several groups is added once.
                        var existingController = affectedControllers.FirstOrDefault(scpID => scpID.SCP_ID == scp.SCP_ID);
                        if (existingController == null)
                        {
                            affectedControllers.Add(scp);
                        }
                    }
                }
            }
            return affectedControllers.Distinct().ToList();
        }

        #region Validators
        //Validators
        private bool ValidatorAccessGroups()
        {
            // The result is true when no limits are exceeded, or when the user answers Yes to the
            // warning notice. It is false when the user declines or an exception occurs.
            bool isValid = true;
          
            try
            {
                List<string> warningList = new List<string>();
                CardDatabasesCache cardDatabases = new CardDatabasesCache();

                List<SCP> affectedControllers = AffectedControllers();
                List<AccessGroupGlobal> assignedAccessGroups = AssignedAccessGroups();
                // Each entry of currentAccessGroups lines up with one assigned group and is used
                // to count how many groups reach each controller.
                List<List<short>> currentAccessGroups = ControllerAccessGroups(assignedAccessGroups);

                //get a filter list of real controllers
                foreach (SCP scp in affectedControllers.Where(s=> s.SCPType_ID != (short)SCP.DeviceType.IOStar))
                {
                    // IOStar devices are filtered out above, so only the remaining controllers get
                    // both limit checks. Each failing check adds one warning naming the
                    // controller.
                    if (!ValidateAccessGroupCountPerController(scp, currentAccessGroups, cardDatabases))
                        warningList.Add(string.Format("Maximum Access Groups value exceeded for controller {0}",
                                                        scp.Node.Name));
                    if (!ValidateCardCountPerController(scp, cardDatabases))
                        warningList.Add(string.Format("Maximum Cards value exceeded for controller {0}",
                                                      scp.Node.Name));
                }

                isValid = (warningList.Count == 0);

                if (warningList.Count > 0)
                {
                    isValid = false;
                    CardAccessGroupValidationNotice noticeDlg = new CardAccessGroupValidationNotice(warningList);
                    // Answering Yes accepts the overflow. DownloadTheCard is set to false, so the
                    // card is saved but not sent to the controllers.
                    if (noticeDlg.ShowDialog() == DialogResult.Yes)
                    {
                        _card.DownloadTheCard = false;
                        isValid = true;
                    }
                }
                else
                {
                    isValid = true;
                }
            }
            catch (Exception ex)
            {
                // On failure isValid is set to false, and DialogResult None keeps the dialog open.
                isValid = false;
                AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(
                    Constant.ExceptionFailValidation
                    , Constant.HeaderValidationError
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Error
                    );
                // DialogResult None keeps the dialog open after the failure message.
                DialogResult = DialogResult.None;
            }
            return isValid;
        }

        private static List<List<short>> ControllerAccessGroups(List<AccessGroupGlobal> assignedGroups)
        {
            var accessGroupsPerController = new List<List<short>>();

            // The controller list is loaded once and reused for every group. The reader list below
            // is loaded again for each group.
            List<SCP> allControllers = SCP.Enumerate();

            foreach (AccessGroupGlobal ag in assignedGroups)
            {
               
                // A time zone of -1 means no access, so only doors and readers with another value
                // count. Elevators count when any floor entry is above -1.
                var scpDoorsAffected = ag.DoorTimeZones.Where(k => k.Value != -1).Select(k => k.Key).ToList();

                var scpReadersAffected = ag.RalvariaReaderTimeZones.Where(k => k.Value != -1).Select(k => k.Key).ToList();

                var scpElevators = ag.ElevatorTimeZones.Where(k => k.Value.Values.Any(id => id > -1)).Select(k => k.Key).Distinct();

                // Union merges the door, reader and elevator IDs, dropping duplicates, into one
                // set of access control reader IDs.
                var affectedAcrIds = scpReadersAffected.ToList().Union(scpDoorsAffected.ToList().Union(scpElevators));

                var accessControlReaders = AccessControlReader.EnumerateDoorsElevatorsRalvaria()
                    .Where(acr => affectedAcrIds.Contains(acr.ACR_ID)).ToList();

                // Joins each affected reader to its controller by SCP_ID and keeps the distinct
                // controller IDs for this group.
                var controllerAccessGroups =
               accessControlReaders.SelectMany(
               acr => allControllers, (acr, scp) => new { acr, scp })
               .Where(a => a.acr.SCP_ID == a.scp.SCP_ID)
               .Select(a => a.scp.SCP_ID)
               .Distinct();

                accessGroupsPerController.Add(controllerAccessGroups.ToList());
            }

            return accessGroupsPerController;
        }

        private void _customValidatorVacationEndDate_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                if (_dateTimePickerVacationEndDate.Enabled)
                {
                    // An enabled end date is valid only when the start date is enabled too. If the
                    // end date is disabled, the check always passes.
                    e.Valid = _dateTimePickerVacationStartDate.Enabled;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(
                    Constant.ExceptionFailValidation
                    , Constant.HeaderValidationError
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Error
                    );
                // Any exception during validation cancels and closes the whole dialog, unlike the
                // access-group check, which keeps it open.
                DialogResult = DialogResult.Cancel;
                Close();
            }
        }

        private void _customValidatorCardNumber_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                _validatorCardNumber.Validate();
                // If the basic card number validator already failed, this check stays valid so
                // only one error is reported for the field.
                if (!_validatorCardNumber.IsValid)
                {
                    return;
                }
                var textBoxCardNumber = (TextBox)this._customValidatorCardNumber.ControlToValidate;
                try
                {
                    // Convert.ToInt64 throws on text that is not a number or overflows a long, and
                    // the catch then marks the field invalid.
                    Convert.ToInt64(textBoxCardNumber.Text);

                    // The flag is true when any character after trimming is not numeric. This
                    // rejects text such as "-5" or "+5", which ToInt64 accepts.
                    var isNumericValue = (textBoxCardNumber.Text.Trim().ToList()).Any(c => !(char.IsNumber(c)));

                    if (isNumericValue) e.Valid = false;
                }
                catch
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(
                    Constant.ExceptionFailValidation
                    , Constant.HeaderValidationError
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Error
                    );
                DialogResult = DialogResult.Cancel;
                Close();
            }
        }

        private void _customValidatorCardData_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                var textBoxCardData = (TextBox)this._customValidatorCardData.ControlToValidate;
                
                // Card data must match the configured card number format.
                e.Valid = CardNumberHelper.IsValidCardData(textBoxCardData.Text, _cardEntrySettings.NumberFormat);
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(
                    Constant.ExceptionFailValidation
                    , Constant.HeaderValidationError
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Error
                );

                DialogResult = DialogResult.Cancel;
                Close();
            }
        }
        #endregion

        private void CardProperties_Load(object sender, EventArgs e)
        {
            if (DesignMode) return;

            // Editable dialogs need no change. For read-only ones, every direct child control of
            // each tab is disabled, which also disables anything inside those controls.
            if (_readOnly == false) return;
            foreach (TabPage tabpage in _tabControlCardInformation.TabPages)
            {
                foreach (Control cntrl in tabpage.Controls)
                {
                    cntrl.Enabled = false;
                }
            }
        }

        public int CommandCount
        {
            get
            {
                // ToggleLock commands count twice and all other commands once. Five commands with
                // two toggles give 3 + 4 = 7.
                int singleStateCommandCount = _commandData.Count(x => x.Command.Command == CredentialCommandType.ToggleLock);
                return (_commandData.Count - singleStateCommandCount) + (singleStateCommandCount * 2);
            }

        }

        /// <summary>
        /// Handling DataError with an empty body suppresses the DataGridView's default error
        /// dialog.
        /// </summary>
        private void _dataGridUserLevels_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // no data error handling.
        }

        private void _ucFilterSearchLockAccessGroups_CtrlEvents(object sender, EventArgs e)
        {
            ApplyFilter(_dataGridViewLockAccessGroups, _ucFilterSearchLockAccessGroups);
        }

        public static void ApplyFilter(DataGridView gridView, ucFilterSearch filteredSearchControl)
        {
            bool needClearSelection = false;

            // Empty search text makes every row visible and leaves the selection alone.
            if (filteredSearchControl.ControlText.Length == 0)
            {
                foreach (DataGridViewRow row in gridView.Rows)
                {
                    row.Visible = true;
                }
            }
            else
            {
                string text = filteredSearchControl.ControlText.ToUpper();
                foreach (DataGridViewRow row in gridView.Rows)
                {
                    // Rows are made visible before testing so that a row hidden by an earlier
                    // filter is re-evaluated. The match ignores case through ToUpper on both
                    // sides.
                    row.Visible = true;
                    bool hasMatch = false;
                    foreach (DataGridViewCell cell in row.Cells)
                    {
                        // Only visible text or link cells with a value are searched, so checkbox
                        // and hidden columns never match. For example, "lob" matches "Lobby".
                        if ((cell is DataGridViewTextBoxCell || cell is DataGridViewLinkCell)
                          && cell.Visible && cell.Value != null && cell.Value.ToString().ToUpper().Contains(text))
                        {
                            hasMatch = true;
                            break;
                        }
                    }
                    row.Visible = hasMatch;
                    if (!hasMatch)
                    {
                        needClearSelection = true;
                    }
                }
                // If any row was hidden, the whole selection is cleared, so no hidden row stays
                // selected.
                if (needClearSelection)
                    gridView.ClearSelection();
            }
        }
    }
}
