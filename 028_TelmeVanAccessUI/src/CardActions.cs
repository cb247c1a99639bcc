/*
 * Sends card commands to a panel for one card or for all cards: an antipassback free pass, a
 * use-count limit, a simulated card read and a host grant or deny response. The constructor picks
 * single-card or all-cards mode by whether a card is passed, and removes the tab pages that mode
 * cannot use. LoadControls binds the site list, and selection changes then cascade from site to
 * panel to the reader and area lists. Each execute button validates the panel and then its own
 * input, and calls PrepareCommandExecution, an Execute method and FinalizeCommandExecution with
 * the send result. With the time test on, the simulate command waits for the panel's ID report,
 * and a one-shot timer ends the command as failed if no report has set _statusWasReceived in time.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Timers;
using System.Windows.Forms;
using Exceptions = TelmeVan.Data;

using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing;
using TelmeVan.Data;
using TelmeVan.AccessUI.Objects;
using TelmeVan.CustomValidation;
using TelmeVan.Common;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Dialog for panel-level card actions; all commands go through _Asi from the base class, and
    /// the shared result handler is passed with each one.
    /// </summary>
    public class CardActions : ActionsBase
    {

        /// <summary>
        /// Use count sent when the None radio is chosen.
        /// </summary>
        const int NO_USE = 0;
        /// <summary>
        /// Use count sent for unlimited use; the range validator allows 1 to 254 for typed counts,
        /// so a typed count never equals this value or NO_USE.
        /// </summary>
        const int UNLIMITED_USE = 255;

        /// <summary>
        /// Text put back into the hidden use-count box so that the required and range validators,
        /// which always run, still pass when None or Unlimited is chosen.
        /// </summary>
        const string DEFAULT_USE_COUNT_VALUE = "1";

        /// <summary>
        /// Action codes for the host response command, chosen by the allow and deny radios.
        /// </summary>
        const short ALLOW_ACCESS = 1;
        const short DENY_ACCESS = 0;

        /// <summary>
        /// Action codes for the simulate command, chosen by the simulate and disable radios.
        /// </summary>
        const short SIMULATE_ENABLE = 1;
        const short SIMULATE_DISABLE = 0;

        const short FREE_PASS_VALUE = 0;

        /// <summary>
        /// AllCards is used when no card is given; commands then carry a card number of -1.
        /// </summary>
        private enum CardActionProcess
        {
            AllCards = 0,
            SingleCard
        }
        /// <summary>
        /// Used only to read the cardholder's cards from the database in LoadControls.
        /// </summary>
        private long _cardholderId;
        private string _cardholderName;
        /// <summary>
        /// Card passed to the constructor; null in all-cards mode, so only single-card paths may
        /// dereference it.
        /// </summary>
        private Objects.Card _card;
        /// <summary>
        /// Database copy of _card, matched by card number in LoadControls; stays null if no card of
        /// this cardholder matches.
        /// </summary>
        private Objects.Card _databaseCard;
        private CardActionProcess _actionProcess;

        /// <summary>
        /// Set to false by the site-and-panel constructor, which makes LoadControls preselect and
        /// lock the site and panel lists.
        /// </summary>
        private bool _needPanelSelect = true;
        /// <summary>
        /// Site and panel preset by the second constructor; -1 means none was given.
        /// </summary>
        private short _siteId = -1;
        private short _scpId = -1;
        /// <summary>
        /// Maximum counts read in LoadControls; -1 until then.
        /// </summary>
        private int _maxAccessLevels = -1;
        private int _maxUserLevels = -1;
        private int _maxPrecisionAccessLevels = -1;

        /// <summary>
        /// Shared by the ID report handler and the timer callback: the handler sets it, and the
        /// callback does nothing once it is true.
        /// </summary>
        private bool _statusWasReceived;
        /// <summary>
        /// One-shot timeout for the ID report wait, created on each time-test simulate click.
        /// </summary>
        private System.Threading.Timer _idReportTimer;
        /// <summary>
        /// Unix epoch base used to turn the panel clock into seconds for the time test.
        /// </summary>
        private readonly DateTime _timeSince1970 = new DateTime(1970, 1, 1, 0 ,0, 0);
        /// <summary>
        /// Panel clock from the last ID report; holds DateTime.MinValue until a report arrives.
        /// </summary>
        private DateTime _timeTestTimeFromReport = DateTime.MinValue;
        /// <summary>
        /// Added to the panel time so the simulated read time stays ahead while the message is in
        /// transit.
        /// </summary>
        private const int TIME_OFFSET = 45; // seconds
        /// <summary>
        /// How long to wait for the ID report: 10000 ms, that is 10 seconds.
        /// </summary>
        private const int MAX_WAIT = 10000; // milliseconds


        /// <summary>
        /// Parameterless constructor; it builds the controls only and sets no card, mode or base
        /// methods.
        /// </summary>
        public CardActions()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Sets the mode from the card, fills the header labels and removes tab pages the mode
        /// cannot use; hostResponse controls whether the grant/deny tab stays.
        /// </summary>
        public CardActions(Objects.Card card, string cardholder, long cardholderId, bool hostResponse, IMainFormAccessMethods methods)
            : base(methods)
        {
            InitializeComponent();

            _card = card;
            _cardholderId = cardholderId;
            _cardholderName = cardholder;

            // No card means all cards: labels show the all-cards text, and the grant/deny and
            // simulate tabs go, since both commands need a single card number.
            if (_card == null)
            {
                _actionProcess = CardActionProcess.AllCards;
                _labelCardholderName.Text = Constant.CardActionsAllCards;
                _labelCardNumber.Text = Constant.CardActionsAllCards;
                _TabControlActions.TabPages.Remove(_tabPageAccessGrantDeny);
                _TabControlActions.TabPages.Remove(_tabPageCardSimulate);
            }
            else
            {
                _actionProcess = CardActionProcess.SingleCard;
                _labelCardholderName.Text = _cardholderName;
                _labelCardNumber.Text = _card.CardNumber.ToString();

                // Without host response enabled, the grant/deny tab is removed even for a single
                // card.
                if (!hostResponse)
                {
                    _TabControlActions.TabPages.Remove(_tabPageAccessGrantDeny);
                }
            }

            _ExecuteButtons.Add(_buttonExecuteFreePass);
            _ExecuteButtons.Add(_buttonGrantDenyAccess);
            _ExecuteButtons.Add(_buttonSetUseCount);
            _ExecuteButtons.Add(_buttonSimulate);

            // The simulate and status tabs are removed in both modes, and the copy button is
            // hidden, so its click handler cannot be reached from the dialog.
            _TabControlActions.TabPages.Remove(_tabPageCardSimulate);
            _TabControlActions.TabPages.Remove(_TabPageStatus);// ANT-879 prevents risk of crash in sub-view
            _buttonCopyToClipboard.Visible = false;
        }

        /// <summary>
        /// Used when the panel is already known; the ids are applied in LoadControls, which locks
        /// the site and panel lists to them.
        /// </summary>
        public CardActions(Objects.Card card, string cardholder, long cardholderId, bool hostResponse, short siteId, short scpId, IMainFormAccessMethods methods)
            : this(card, cardholder, cardholderId, hostResponse, methods)
        {
            _siteId = siteId;
            _scpId = scpId;
            _needPanelSelect = false;
        }


        #region Send Commands
        //=================================================================
        private bool ExecuteAntipassbackFreePassCommand()
        {
            // -1 tells the panel command to apply to all cards; a single card sends its own
            // number.
            long cardNumber = -1;
            if (_actionProcess == CardActionProcess.SingleCard)
            {
                cardNumber = _card.CardNumber;
            }

            short panelId = Convert.ToInt16(_comboBoxPanel.SelectedValue);

            // The area sent is the row's Mercury_AccessArea_Index column, not the list's
            // ValueMember AccessArea_ID, so the two can differ; the area validator runs first so
            // an item is selected.
            DataRowView rowView = (DataRowView)_comboBoxArea.SelectedItem;
            short areaId = Convert.ToInt16(rowView["Mercury_AccessArea_Index"]);

            //------------------------------------------------------
            bool execute = _Asi.CardAntipassbackFreePassCommand(panelId,
                                                      cardNumber,
                                                      areaId,
                                                      _ResultHandler);
            // The bool only says whether the command was sent; the click handler passes it on to
            // FinalizeCommandExecution.
            return execute;
        }

        //=================================================================
        private bool ExecuteSetUseLimitCommand()
        {
            short panelId = Convert.ToInt16(_comboBoxPanel.SelectedValue);

            long cardNumber = -1;
            if (_actionProcess == CardActionProcess.SingleCard)
            {
                cardNumber = _card.CardNumber;
            }

            // The radio decides the count: None gives 0, Unlimited gives 255, otherwise the typed
            // text, so "12" gives 12; the validators have already held typed text to 1..254.
            short useCount = -1;
            if (_radioButtonNone.Checked)
            {
                useCount = NO_USE;
            }
            else if (_radioButtonUnlimitedUse.Checked)
            {
                useCount = UNLIMITED_USE;
            }
            else
            {
                useCount = Convert.ToInt16(_maskedTextBoxUseCount.Text);
            }
            //------------------------------------------------------
            bool execute = _Asi.CardSetUseLimitCommand(panelId,
                                                      cardNumber,
                                                      useCount,
                                                      _ResultHandler);
            return execute;
        }

        //=================================================================
        private bool ExecuteSimulateCardReadCommand()
        {
            // Needs single-card mode, since it reads _card.CardNumber and _card.IssueCode below.
            short panelId = Convert.ToInt16(_comboBoxPanel.SelectedValue);

            // The reader sent is the row's Mercury_ACR_Index column rather than the list's ACR_ID
            // value.
            DataRowView rowView = (DataRowView)_comboBoxAcrSimulate.SelectedItem;
            short acrId = Convert.ToInt16(rowView["Mercury_ACR_Index"]);

            short action = -1;
            if (_radioButtonSimulate.Checked)
            {
                action = SIMULATE_ENABLE;
            }
            else
            {
                action = SIMULATE_DISABLE;
            }

            // -1 means no time test; this is the value used when the checkbox is cleared.
            int timeTest = -1;
            if (_checkBoxTimeTest.Checked)
            {
                //set in seconds since 1970 - //offset to allow time for message transmission
                timeTest = Convert.ToInt32((_timeTestTimeFromReport - _timeSince1970).TotalSeconds) + TIME_OFFSET;
            }

            //------------------------------------------------------
            bool execute = _Asi.CardSimulateReadCommand(panelId,
                                                      acrId,
                                                      action,
                                                      timeTest,
                                                      -1,
                                                      _card.CardNumber,
                                                      _card.IssueCode, 
                                                      _ResultHandler);
            return execute;
        }

        //=================================================================
        private bool ExecuteHostResponseCommand()
        {
            // Allow sends 1, anything else sends 0; allow is checked by default in the designer
            // code.
            short action = -1;
            if (_radioButtonAllowAccess.Checked)
            {
                action = ALLOW_ACCESS;
            }
            else
            {
                action = DENY_ACCESS;
            }

            short panelId = Convert.ToInt16(_comboBoxPanel.SelectedValue);

            DataRowView rowView = (DataRowView)_comboBoxAcrGrantDeny.SelectedItem;
            // Like the simulate command, the reader comes from the row's Mercury_ACR_Index column;
            // uses _card, so single-card mode only.
            short reader = Convert.ToInt16(rowView["Mercury_ACR_Index"]);

            //------------------------------------------------------
            bool execute = _Asi.CardSendHostResponseCommand(panelId,
                                                            reader,
                                                            action,
                                                            _card.CardNumber,
                                                            _ResultHandler);
            return execute;
        }

        #endregion Send Commands

        #region Event Handlers
        //=================================================================
        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = 33;
        }

        /// <summary>
        /// Load Site and Panel drop down menus with values.
        /// </summary>
        //=================================================================
        protected override void LoadControls()
        {
            // Setting DataSource after DisplayMember and ValueMember lets the site list fire its
            // selection handler with SITE_ID values, which fills the panel list in turn.
            try
            {
                DataTable dtSite = Lookup.GetSites();
                _comboBoxSite.DisplayMember = "Name";
                _comboBoxSite.ValueMember = "SITE_ID";
                _comboBoxSite.DataSource = dtSite;

                _maxAccessLevels = Lookup.ReadMaxCount("ALVL_EXTD");
                _maxUserLevels = Lookup.ReadMaxCount("ULVL");
                _maxPrecisionAccessLevels = Lookup.ReadMaxCount("ACR_PER_SCP");

                // The site must be set before the panel: setting the site rebinds the panel list,
                // which would discard an earlier panel choice.
                if (!_needPanelSelect)
                {
                    _comboBoxSite.SelectedValue = _siteId;
                    _comboBoxPanel.SelectedValue = _scpId;

                    _comboBoxSite.Enabled = false;
                    _comboBoxPanel.Enabled = false;
                }

                //get DB Card.
                //The _card has just been read from the panel and may not reflect what the DB contains.
                if (_actionProcess == CardActionProcess.SingleCard)
                {
                    // _card came from the panel and may differ from the database, so the
                    // cardholder's stored cards are read without status and matched by number.
                    CardCollection cards = new CardCollection(_cardholderId);

                    //get all cards without
                    cards.Read(isGetStatusRequired: false);
                    // The first card with the same number wins; the loop leaves _databaseCard null
                    // if none matches.
                    foreach (Objects.Card card in cards)
                    {
                        if (card.CardNumber == _card.CardNumber)
                        {
                            _databaseCard = card;
                            break;
                        }
                    }
                }
            }
            catch (IDDataException idDataEx)
            {
                //will re-throw or do nothing if error was not handled
                if (AppContext.One.ExHandler.Handle(idDataEx))
                {
                    // Rethrows the original data exception only when the handler reports it as
                    // unhandled.
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Other errors are traced, then wrapped with the load-failure message before the
                // handler decides whether to rethrow.
                ex.WriteToTrace();
                var customEx = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
                //will re-throw or do nothing if error was not handled
                if (AppContext.One.ExHandler.Handle(customEx))
                {
                    throw customEx;
                }
            }
        }

        //=================================================================
        // COMBOBOX
        //=================================================================
        private void _comboBoxSite_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // -1 stands for no site; any other value loads that site's panels.
                if (Convert.ToInt32(_comboBoxSite.SelectedValue) != -1)
                {
                    int siteID = Convert.ToInt32(_comboBoxSite.SelectedValue);
                    // Binding the first table fires the panel handler, which then reloads the
                    // reader and area lists.
                    DataSet dsPanels = Lookup.GetSitePanels(siteID);

                    _comboBoxPanel.DisplayMember = "Name";
                    _comboBoxPanel.ValueMember = "SCP_ID";
                    _comboBoxPanel.DataSource = dsPanels.Tables[0];
                }
                else
                {
                    _comboBoxPanel.Items.Clear();
                }
            }
            catch (IDDataException idDataEx)
            {
                //will re-throw or do nothing if error was not handled
                if (AppContext.One.ExHandler.Handle(idDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleActionsDialogError();
            }
        }

        //=================================================================
        // COMBOBOX
        //=================================================================
        private void _comboBoxPanel_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Every panel change rebinds both reader lists and the area list, so earlier
                // reader and area choices are replaced.
                int panelId = Convert.ToInt32(_comboBoxPanel.SelectedValue);

                //populate comboboxes with panel reader list
                DataSet dsPanelReaders = Lookup.GetPanelAcrs(panelId);

                _comboBoxAcrSimulate.DisplayMember = "Name";
                _comboBoxAcrSimulate.ValueMember = "ACR_ID";
                _comboBoxAcrSimulate.DataSource = dsPanelReaders.Tables[0];

                // A second fetch gives the grant/deny list its own table; two lists bound to one
                // table would share one currency position, so picking a reader in one would move
                // the other.
                DataSet dsPanelReaders2 = Lookup.GetPanelAcrs(panelId);

                _comboBoxAcrGrantDeny.DisplayMember = "Name";
                _comboBoxAcrGrantDeny.ValueMember = "ACR_ID";
                _comboBoxAcrGrantDeny.DataSource = dsPanelReaders2.Tables[0];

                DataSet dsArea = Lookup.GetScpAssigned(panelId, "ID_ActionAccessAreaLookup");

                _comboBoxArea.DisplayMember = "Name";
                _comboBoxArea.ValueMember = "AccessArea_ID";
                _comboBoxArea.DataSource = dsArea.Tables[0];

                // In all-cards mode the area is fixed at 0 and locked, so the free pass is sent
                // for area 0; 0 also passes the area validator, which only rejects -1 and null.
                if (_actionProcess == CardActionProcess.AllCards)
                {
                    _comboBoxArea.SelectedValue = (short)0;
                    _comboBoxArea.Enabled = false;
                }
                else
                {
                    _comboBoxArea.Enabled = true;
                }
            }
            catch (IDDataException idDataEx)
            {
                //will re-throw or do nothing if error was not handled
                if (AppContext.One.ExHandler.Handle(idDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleActionsDialogError();
            }
        }

        //=================================================================
        private void _radioButtonEnterUseCount_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // Runs on both check and uncheck; leaving the entry radio resets the box to "1"
                // and hides it so the always-run validators stay valid.
                if (_radioButtonEnterUseCount.Checked)
                {
                    _maskedTextBoxUseCount.Visible = true;
                }
                else
                {
                    _maskedTextBoxUseCount.Text = DEFAULT_USE_COUNT_VALUE;
                    _maskedTextBoxUseCount.Visible = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleActionsDialogError();
            }
        }

        //=================================================================
        private void _customValidatorPanel_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            // Valid only when a panel value exists and is not -1.
            int panel = -1;

            try
            {
                //VALIDATE SELECTION
                if (_comboBoxPanel.SelectedValue != null)
                {
                    panel = Convert.ToInt32(_comboBoxPanel.SelectedValue);
                    e.Valid = panel != -1;
                }
                else
                {
                    e.Valid = false;
                }

                //set focus and propmt
                if (!e.Valid)
                {
                    // Switches to the panel tab so the failed choice is visible.
                    _TabControlActions.SelectedTab = _tabPagePanelSelection;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        //=================================================================
        private void _customValidatorArea_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            // Same rule as the panel check, null or -1 fails, applied to the area list.
            int area = -1;

            try
            {
                //VALIDATE SELECTION
                if (_comboBoxArea.SelectedValue != null)
                {
                    area = Convert.ToInt32(_comboBoxArea.SelectedValue);
                    e.Valid = area != -1;
                }
                else
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        //=================================================================
        private void _customValidatorAcrSimulate_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            // Same null or -1 rule, applied to the simulate reader list.
            int portal = -1;

            try
            {
                //VALIDATE SELECTION
                if (_comboBoxAcrSimulate.SelectedValue != null)
                {
                    portal = Convert.ToInt32(_comboBoxAcrSimulate.SelectedValue);
                    e.Valid = portal != -1;
                }
                else
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        //=================================================================
        private void _customValidatorAcrGrantDeny_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            // Same null or -1 rule, applied to the grant/deny reader list.
            int portal = -1;

            try
            {
                //VALIDATE SELECTION
                if (_comboBoxAcrGrantDeny.SelectedValue != null)
                {
                    portal = Convert.ToInt32(_comboBoxAcrGrantDeny.SelectedValue);
                    e.Valid = portal != -1;
                }
                else
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        //=================================================================
        // Execute button click event
        //=================================================================
        private void _buttonExecuteFreePass_Click(object sender, EventArgs e)
        {
            try
            {
                // The panel is checked first and the area only if the panel passed; then prepare,
                // send and finalize run in that order.
                bool validControls = true;

                try
                {
                    //Validate that all server/driver/panel/asi messaging is valid before execution
                    _customValidatorPanel.Validate();
                    validControls &= _customValidatorPanel.IsValid;

                    if (validControls)
                    {
                        _customValidatorArea.Validate();
                        validControls &= _customValidatorArea.IsValid;
                    }
                }
                catch (Exception ex)
                {
                    AppContext.One.ExHandler.Handle(ex);
                    HandleValidationDialogError();
                }

                if (validControls)
                {
                    // Runs before the send, and FinalizeCommandExecution gets the send result
                    // afterwards.
                    PrepareCommandExecution();

                    bool execute = ExecuteAntipassbackFreePassCommand();

                    FinalizeCommandExecution(execute);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        //=================================================================
        // Execute button click event
        //=================================================================
        private void _buttonSetUseCount_Click(object sender, EventArgs e)
        {
            try
            {
                bool validControls = true;

                try
                {
                    //Validate that all server/driver/panel/asi messaging is valid before execution
                    _customValidatorPanel.Validate();
                    validControls &= _customValidatorPanel.IsValid;

                    if (validControls)
                    {
                        // Both use-count validators run whatever radio is chosen, which is why the
                        // hidden box is kept at "1".
                        _requiredFieldValidatorUseCount.Validate();
                        _rangeValidatorUseCount.Validate();

                        validControls &= _requiredFieldValidatorUseCount.IsValid;
                        validControls &= _rangeValidatorUseCount.IsValid;
                    }
                }
                catch (Exception ex)
                {
                    AppContext.One.ExHandler.Handle(ex);
                    HandleValidationDialogError();
                }

                if (validControls)
                {
                    PrepareCommandExecution();

                    bool execute = ExecuteSetUseLimitCommand();

                    FinalizeCommandExecution(execute);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        //=================================================================
        private void _buttonSimulate_Click(object sender, EventArgs e)
        {
            try
            {
                bool validControls = true;

                try
                {
                    //Validate that all server/driver/panel/asi messaging is valid before execution
                    _customValidatorPanel.Validate();
                    validControls &= _customValidatorPanel.IsValid;

                    if (validControls)
                    {
                        _customValidatorAcrSimulate.Validate();
                        validControls &= _customValidatorAcrSimulate.IsValid;
                    }
                }
                catch (Exception ex)
                {
                    AppContext.One.ExHandler.Handle(ex);
                    HandleValidationDialogError();
                }

                if (validControls)
                {
                    PrepareCommandExecution();
                    // Time test path: no command is sent here; the ID report handler or the timer
                    // callback finishes it later.
                    if (_checkBoxTimeTest.Checked)
                    {
                        // Without the event client the panel clock cannot be read, so the action
                        // is logged and finalized as failed.
                        if (_Asi.EventClient.IsAvailable)
                        {
                            //need the time from the panel
                            var client = (AccessEventSelfPacedClient)_Asi.EventClient;
                            // Removing before adding keeps one subscription even after repeated
                            // clicks.
                            client.HardwareStatusEventReceived -= client_IDReportStatusEventReceived;
                            client.HardwareStatusEventReceived += client_IDReportStatusEventReceived;
                            var filter = new TelmeVan.Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec();
                            // Only ID report replies are requested, and the handler also checks
                            // the reply type.
                            filter.AddReplyType(MercurySCPReplyType.IDReport);
                            client.SubscribeToHardwareStatusEvents(filter);
                            var panelId = Convert.ToInt16(_comboBoxPanel.SelectedValue);
                            // Asks the selected panel for its status; the ID report in the reply
                            // carries the panel clock.
                            _Asi.StatusRequestScpId(panelId);
                            _statusWasReceived = false;
                            var asyncCallback = new System.Threading.TimerCallback(StatusRequestCallback);
                            // Period -1 makes the timer fire once, after MAX_WAIT ms.
                            _idReportTimer = new System.Threading.Timer(asyncCallback, null, MAX_WAIT, -1);
                        }
                        else
                        {
                            AppContext.One.Logger.Log("Access Event Self Paced Client was not available during card simulate action.",
                                                           TelmeVan.Logging.Category.Info,
                                                           TelmeVan.Logging.Priority.Normal);
                            FinalizeCommandExecution(false);
                        }
                    }
                    else
                    {
                        // No time test: the command is sent at once with a time of -1.
                        bool execute = ExecuteSimulateCardReadCommand();

                        FinalizeCommandExecution(execute);
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        //=================================================================
        private void _buttonGrantDenyAccess_Click(object sender, EventArgs e)
        {
            try
            {
                // Checks the panel and then the grant/deny reader before sending the host
                // response.
                bool validControls = true;

                try
                {
                    //Validate that all server/driver/panel/asi messaging is valid before execution
                    _customValidatorPanel.Validate();
                    validControls &= _customValidatorPanel.IsValid;

                    if (validControls)
                    {
                        _customValidatorAcrGrantDeny.Validate();
                        validControls &= _customValidatorAcrGrantDeny.IsValid;
                    }
                }
                catch (Exception ex)
                {
                    AppContext.One.ExHandler.Handle(ex);
                    HandleValidationDialogError();
                }

                if (validControls)
                {
                    PrepareCommandExecution();

                    bool execute = ExecuteHostResponseCommand();

                    FinalizeCommandExecution(execute);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        /// <summary>
        /// Handles the reply to the status request: marks it received so the timeout does nothing,
        /// unsubscribes so later reports cannot send again, stores the panel clock and sends the
        /// simulate command with it.
        /// </summary>
        private void client_IDReportStatusEventReceived(object sender, Access.Eventing.HardwareStatusing.AccessHardwareStatusEventArgs args, Access.Eventing.HardwareStatusing.AccessHardwareStatusEvent statusEvent)
        {
            // Other hardware status replies are ignored and leave the timeout running.
            if (statusEvent.ReplyType == MercurySCPReplyType.IDReport)
            {
                _statusWasReceived = true;
                if (_Asi.EventClient.IsAvailable)
                {
                    var client = (AccessEventSelfPacedClient)_Asi.EventClient;
                    client.HardwareStatusEventReceived -= client_IDReportStatusEventReceived;
                }

                // The panel clock must be stored before the send, since
                // ExecuteSimulateCardReadCommand reads it to work out the time test.
                var reply = (SCPReplyIDReport)statusEvent.Reply.ReplyData;
                _timeTestTimeFromReport = reply.PanelClock;

                bool execute = ExecuteSimulateCardReadCommand();

                FinalizeCommandExecution(execute);
            }
        }

        /// <summary>
        /// Timer callback, run on a thread-pool thread after MAX_WAIT; if no ID report has set the
        /// flag, it unsubscribes the handler and finalizes the command as failed.
        /// </summary>
        private void StatusRequestCallback(Object state)
        {
            if (!_statusWasReceived)
            {
                if (_Asi != null)
                {
                    if (_Asi.EventClient.IsAvailable)
                    {
                        var client = (AccessEventSelfPacedClient)_Asi.EventClient;
                        client.HardwareStatusEventReceived -= client_IDReportStatusEventReceived;
                    }
                }
                FinalizeCommandExecution(false);
            }
        }
        //=================================================================

        private void _buttonCopyToClipboard_Click(object sender, EventArgs e)
        {
            // Copies the card number as shown, or the all-cards text in all-cards mode.
            Clipboard.SetText(_labelCardNumber.Text);
        }
        #endregion Event Handlers
        #region Component Designer generated code
        //=================================================================
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            // Unsubscribes the ID report handler so the event client does not call into a disposed
            // dialog.
            if (disposing && _Asi != null)
            {
                if (_Asi.EventClient.IsAvailable)
                {
                    var client = (AccessEventSelfPacedClient)_Asi.EventClient;
                    client.HardwareStatusEventReceived -= client_IDReportStatusEventReceived;
                }

            }

            base.Dispose(disposing);
        }

        //=================================================================
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CardActions));
            this._tabPagePanelSelection = new System.Windows.Forms.TabPage();
            this._buttonCopyToClipboard = new System.Windows.Forms.Button();
            this._comboBoxSite = new System.Windows.Forms.ComboBox();
            this._labelSite = new System.Windows.Forms.Label();
            this._comboBoxPanel = new System.Windows.Forms.ComboBox();
            this._labelScp = new System.Windows.Forms.Label();
            this._labelCardNumber = new System.Windows.Forms.Label();
            this._labelCardNumberTitle = new System.Windows.Forms.Label();
            this._labelCardholderName = new System.Windows.Forms.Label();
            this._labelCardholderNameTitle = new System.Windows.Forms.Label();
            this._tabPageUseLimitAntipassback = new System.Windows.Forms.TabPage();
            this._groupBoxAntipassback = new System.Windows.Forms.GroupBox();
            this._buttonExecuteFreePass = new System.Windows.Forms.Button();
            this._labelArea = new System.Windows.Forms.Label();
            this._comboBoxArea = new System.Windows.Forms.ComboBox();
            this._groupBoxUseLimit = new System.Windows.Forms.GroupBox();
            this._maskedTextBoxUseCount = new System.Windows.Forms.MaskedTextBox();
            this._radioButtonUnlimitedUse = new System.Windows.Forms.RadioButton();
            this._radioButtonEnterUseCount = new System.Windows.Forms.RadioButton();
            this._buttonSetUseCount = new System.Windows.Forms.Button();
            this._radioButtonNone = new System.Windows.Forms.RadioButton();
            this._tabPageCardSimulate = new System.Windows.Forms.TabPage();
            this._groupBoxSimulate = new System.Windows.Forms.GroupBox();
            this._checkBoxTimeTest = new System.Windows.Forms.CheckBox();
            this._radioButtonDisable = new System.Windows.Forms.RadioButton();
            this._radioButtonSimulate = new System.Windows.Forms.RadioButton();
            this._buttonSimulate = new System.Windows.Forms.Button();
            this._labelAcrSimulate = new System.Windows.Forms.Label();
            this._comboBoxAcrSimulate = new System.Windows.Forms.ComboBox();
            this._tabPageAccessGrantDeny = new System.Windows.Forms.TabPage();
            this._groupBoxGrantDeny = new System.Windows.Forms.GroupBox();
            this._comboBoxAcrGrantDeny = new System.Windows.Forms.ComboBox();
            this._buttonGrantDenyAccess = new System.Windows.Forms.Button();
            this._radioButtonDenyAccess = new System.Windows.Forms.RadioButton();
            this._radioButtonAllowAccess = new System.Windows.Forms.RadioButton();
            this._labelAcrGrantDeny = new System.Windows.Forms.Label();
            this._rangeValidatorUseCount = new TelmeVan.CustomValidation.RangeValidator();
            this._requiredFieldValidatorUseCount = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._customValidatorPanel = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorArea = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorAcrSimulate = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorAcrGrantDeny = new TelmeVan.CustomValidation.CustomValidator();
            this._TabControlActions.SuspendLayout();
            this._TabPageStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this._tabPagePanelSelection.SuspendLayout();
            this._tabPageUseLimitAntipassback.SuspendLayout();
            this._groupBoxAntipassback.SuspendLayout();
            this._groupBoxUseLimit.SuspendLayout();
            this._tabPageCardSimulate.SuspendLayout();
            this._groupBoxSimulate.SuspendLayout();
            this._tabPageAccessGrantDeny.SuspendLayout();
            this._groupBoxGrantDeny.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorUseCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorUseCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPanel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorArea)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAcrSimulate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAcrGrantDeny)).BeginInit();
            this.SuspendLayout();
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._ToolTip.SetToolTip(this._LabelInstructions, resources.GetString("_LabelInstructions.ToolTip"));
            // 
            // _LabelImage
            // 
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            this._ToolTip.SetToolTip(this._LabelImage, resources.GetString("_LabelImage.ToolTip"));
            // 
            // _TabControlActions
            // 
            resources.ApplyResources(this._TabControlActions, "_TabControlActions");
            this._TabControlActions.Controls.Add(this._tabPagePanelSelection);
            this._TabControlActions.Controls.Add(this._tabPageUseLimitAntipassback);
            this._TabControlActions.Controls.Add(this._tabPageCardSimulate);
            this._TabControlActions.Controls.Add(this._tabPageAccessGrantDeny);
            this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
            this._TabControlActions.Controls.SetChildIndex(this._tabPageAccessGrantDeny, 0);
            this._TabControlActions.Controls.SetChildIndex(this._tabPageCardSimulate, 0);
            this._TabControlActions.Controls.SetChildIndex(this._tabPageUseLimitAntipassback, 0);
            this._TabControlActions.Controls.SetChildIndex(this._tabPagePanelSelection, 0);
            this._TabControlActions.Controls.SetChildIndex(this._TabPageStatus, 0);
            // 
            // _TabPageStatus
            // 
            resources.ApplyResources(this._TabPageStatus, "_TabPageStatus");
            this._ToolTip.SetToolTip(this._TabPageStatus, resources.GetString("_TabPageStatus.ToolTip"));
            this._TabPageStatus.UseVisualStyleBackColor = true;
            // 
            // _ButtonUpdateStatus
            // 
            resources.ApplyResources(this._ButtonUpdateStatus, "_ButtonUpdateStatus");
            this._ToolTip.SetToolTip(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.ToolTip"));
            // 
            // _ButtonClose
            // 
            resources.ApplyResources(this._ButtonClose, "_ButtonClose");
            this._ToolTip.SetToolTip(this._ButtonClose, resources.GetString("_ButtonClose.ToolTip"));
            // 
            // _tabPagePanelSelection
            // 
            resources.ApplyResources(this._tabPagePanelSelection, "_tabPagePanelSelection");
            this._tabPagePanelSelection.BackColor = System.Drawing.Color.White;
            this._tabPagePanelSelection.Controls.Add(this._buttonCopyToClipboard);
            this._tabPagePanelSelection.Controls.Add(this._comboBoxSite);
            this._tabPagePanelSelection.Controls.Add(this._labelSite);
            this._tabPagePanelSelection.Controls.Add(this._comboBoxPanel);
            this._tabPagePanelSelection.Controls.Add(this._labelScp);
            this._tabPagePanelSelection.Controls.Add(this._labelCardNumber);
            this._tabPagePanelSelection.Controls.Add(this._labelCardNumberTitle);
            this._tabPagePanelSelection.Controls.Add(this._labelCardholderName);
            this._tabPagePanelSelection.Controls.Add(this._labelCardholderNameTitle);
            this._tabPagePanelSelection.Name = "_tabPagePanelSelection";
            this._ToolTip.SetToolTip(this._tabPagePanelSelection, resources.GetString("_tabPagePanelSelection.ToolTip"));
            this._tabPagePanelSelection.UseVisualStyleBackColor = true;
            // 
            // _buttonCopyToClipboard
            // 
            resources.ApplyResources(this._buttonCopyToClipboard, "_buttonCopyToClipboard");
            this._buttonCopyToClipboard.Name = "_buttonCopyToClipboard";
            this._ToolTip.SetToolTip(this._buttonCopyToClipboard, resources.GetString("_buttonCopyToClipboard.ToolTip"));
            this._buttonCopyToClipboard.UseVisualStyleBackColor = true;
            this._buttonCopyToClipboard.Click += new System.EventHandler(this._buttonCopyToClipboard_Click);
            // 
            // _comboBoxSite
            // 
            resources.ApplyResources(this._comboBoxSite, "_comboBoxSite");
            this._comboBoxSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxSite.FormattingEnabled = true;
            this._comboBoxSite.Name = "_comboBoxSite";
            this._ToolTip.SetToolTip(this._comboBoxSite, resources.GetString("_comboBoxSite.ToolTip"));
            this._comboBoxSite.SelectedIndexChanged += new System.EventHandler(this._comboBoxSite_SelectedIndexChanged);
            // 
            // _labelSite
            // 
            resources.ApplyResources(this._labelSite, "_labelSite");
            this._labelSite.Name = "_labelSite";
            this._ToolTip.SetToolTip(this._labelSite, resources.GetString("_labelSite.ToolTip"));
            // 
            // _comboBoxPanel
            // 
            resources.ApplyResources(this._comboBoxPanel, "_comboBoxPanel");
            this._comboBoxPanel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxPanel.FormattingEnabled = true;
            this._comboBoxPanel.Name = "_comboBoxPanel";
            this._ToolTip.SetToolTip(this._comboBoxPanel, resources.GetString("_comboBoxPanel.ToolTip"));
            this._comboBoxPanel.SelectedIndexChanged += new System.EventHandler(this._comboBoxPanel_SelectedIndexChanged);
            // 
            // _labelScp
            // 
            resources.ApplyResources(this._labelScp, "_labelScp");
            this._labelScp.Name = "_labelScp";
            this._ToolTip.SetToolTip(this._labelScp, resources.GetString("_labelScp.ToolTip"));
            // 
            // _labelCardNumber
            // 
            resources.ApplyResources(this._labelCardNumber, "_labelCardNumber");
            this._labelCardNumber.Name = "_labelCardNumber";
            this._ToolTip.SetToolTip(this._labelCardNumber, resources.GetString("_labelCardNumber.ToolTip"));
            // 
            // _labelCardNumberTitle
            // 
            resources.ApplyResources(this._labelCardNumberTitle, "_labelCardNumberTitle");
            this._labelCardNumberTitle.Name = "_labelCardNumberTitle";
            this._ToolTip.SetToolTip(this._labelCardNumberTitle, resources.GetString("_labelCardNumberTitle.ToolTip"));
            // 
            // _labelCardholderName
            // 
            resources.ApplyResources(this._labelCardholderName, "_labelCardholderName");
            this._labelCardholderName.Name = "_labelCardholderName";
            this._ToolTip.SetToolTip(this._labelCardholderName, resources.GetString("_labelCardholderName.ToolTip"));
            // 
            // _labelCardholderNameTitle
            // 
            resources.ApplyResources(this._labelCardholderNameTitle, "_labelCardholderNameTitle");
            this._labelCardholderNameTitle.Name = "_labelCardholderNameTitle";
            this._ToolTip.SetToolTip(this._labelCardholderNameTitle, resources.GetString("_labelCardholderNameTitle.ToolTip"));
            // 
            // _tabPageUseLimitAntipassback
            // 
            resources.ApplyResources(this._tabPageUseLimitAntipassback, "_tabPageUseLimitAntipassback");
            this._tabPageUseLimitAntipassback.BackColor = System.Drawing.Color.White;
            this._tabPageUseLimitAntipassback.Controls.Add(this._groupBoxAntipassback);
            this._tabPageUseLimitAntipassback.Controls.Add(this._groupBoxUseLimit);
            this._tabPageUseLimitAntipassback.Name = "_tabPageUseLimitAntipassback";
            this._ToolTip.SetToolTip(this._tabPageUseLimitAntipassback, resources.GetString("_tabPageUseLimitAntipassback.ToolTip"));
            this._tabPageUseLimitAntipassback.UseVisualStyleBackColor = true;
            // 
            // _groupBoxAntipassback
            // 
            resources.ApplyResources(this._groupBoxAntipassback, "_groupBoxAntipassback");
            this._groupBoxAntipassback.Controls.Add(this._buttonExecuteFreePass);
            this._groupBoxAntipassback.Controls.Add(this._labelArea);
            this._groupBoxAntipassback.Controls.Add(this._comboBoxArea);
            this._groupBoxAntipassback.Name = "_groupBoxAntipassback";
            this._groupBoxAntipassback.TabStop = false;
            this._ToolTip.SetToolTip(this._groupBoxAntipassback, resources.GetString("_groupBoxAntipassback.ToolTip"));
            // 
            // _buttonExecuteFreePass
            // 
            resources.ApplyResources(this._buttonExecuteFreePass, "_buttonExecuteFreePass");
            this._buttonExecuteFreePass.Name = "_buttonExecuteFreePass";
            this._ToolTip.SetToolTip(this._buttonExecuteFreePass, resources.GetString("_buttonExecuteFreePass.ToolTip"));
            this._buttonExecuteFreePass.Click += new System.EventHandler(this._buttonExecuteFreePass_Click);
            // 
            // _labelArea
            // 
            resources.ApplyResources(this._labelArea, "_labelArea");
            this._labelArea.Name = "_labelArea";
            this._ToolTip.SetToolTip(this._labelArea, resources.GetString("_labelArea.ToolTip"));
            // 
            // _comboBoxArea
            // 
            resources.ApplyResources(this._comboBoxArea, "_comboBoxArea");
            this._comboBoxArea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxArea.FormattingEnabled = true;
            this._comboBoxArea.Name = "_comboBoxArea";
            this._ToolTip.SetToolTip(this._comboBoxArea, resources.GetString("_comboBoxArea.ToolTip"));
            // 
            // _groupBoxUseLimit
            // 
            resources.ApplyResources(this._groupBoxUseLimit, "_groupBoxUseLimit");
            this._groupBoxUseLimit.Controls.Add(this._maskedTextBoxUseCount);
            this._groupBoxUseLimit.Controls.Add(this._radioButtonUnlimitedUse);
            this._groupBoxUseLimit.Controls.Add(this._radioButtonEnterUseCount);
            this._groupBoxUseLimit.Controls.Add(this._buttonSetUseCount);
            this._groupBoxUseLimit.Controls.Add(this._radioButtonNone);
            this._groupBoxUseLimit.Name = "_groupBoxUseLimit";
            this._groupBoxUseLimit.TabStop = false;
            this._ToolTip.SetToolTip(this._groupBoxUseLimit, resources.GetString("_groupBoxUseLimit.ToolTip"));
            // 
            // _maskedTextBoxUseCount
            // 
            resources.ApplyResources(this._maskedTextBoxUseCount, "_maskedTextBoxUseCount");
            this._maskedTextBoxUseCount.AllowPromptAsInput = false;
            this._maskedTextBoxUseCount.AsciiOnly = true;
            this._maskedTextBoxUseCount.BeepOnError = true;
            this._maskedTextBoxUseCount.HidePromptOnLeave = true;
            this._maskedTextBoxUseCount.Name = "_maskedTextBoxUseCount";
            this._ToolTip.SetToolTip(this._maskedTextBoxUseCount, resources.GetString("_maskedTextBoxUseCount.ToolTip"));
            this._maskedTextBoxUseCount.ValidatingType = typeof(int);
            // 
            // _radioButtonUnlimitedUse
            // 
            resources.ApplyResources(this._radioButtonUnlimitedUse, "_radioButtonUnlimitedUse");
            this._radioButtonUnlimitedUse.Name = "_radioButtonUnlimitedUse";
            this._ToolTip.SetToolTip(this._radioButtonUnlimitedUse, resources.GetString("_radioButtonUnlimitedUse.ToolTip"));
            this._radioButtonUnlimitedUse.UseVisualStyleBackColor = true;
            // 
            // _radioButtonEnterUseCount
            // 
            resources.ApplyResources(this._radioButtonEnterUseCount, "_radioButtonEnterUseCount");
            this._radioButtonEnterUseCount.Name = "_radioButtonEnterUseCount";
            this._ToolTip.SetToolTip(this._radioButtonEnterUseCount, resources.GetString("_radioButtonEnterUseCount.ToolTip"));
            this._radioButtonEnterUseCount.UseVisualStyleBackColor = true;
            this._radioButtonEnterUseCount.CheckedChanged += new System.EventHandler(this._radioButtonEnterUseCount_CheckedChanged);
            // 
            // _buttonSetUseCount
            // 
            resources.ApplyResources(this._buttonSetUseCount, "_buttonSetUseCount");
            this._buttonSetUseCount.Name = "_buttonSetUseCount";
            this._ToolTip.SetToolTip(this._buttonSetUseCount, resources.GetString("_buttonSetUseCount.ToolTip"));
            this._buttonSetUseCount.Click += new System.EventHandler(this._buttonSetUseCount_Click);
            // 
            // _radioButtonNone
            // 
            resources.ApplyResources(this._radioButtonNone, "_radioButtonNone");
            this._radioButtonNone.Checked = true;
            this._radioButtonNone.Name = "_radioButtonNone";
            this._radioButtonNone.TabStop = true;
            this._ToolTip.SetToolTip(this._radioButtonNone, resources.GetString("_radioButtonNone.ToolTip"));
            this._radioButtonNone.UseVisualStyleBackColor = true;
            // 
            // _tabPageCardSimulate
            // 
            resources.ApplyResources(this._tabPageCardSimulate, "_tabPageCardSimulate");
            this._tabPageCardSimulate.BackColor = System.Drawing.Color.White;
            this._tabPageCardSimulate.Controls.Add(this._groupBoxSimulate);
            this._tabPageCardSimulate.Name = "_tabPageCardSimulate";
            this._ToolTip.SetToolTip(this._tabPageCardSimulate, resources.GetString("_tabPageCardSimulate.ToolTip"));
            this._tabPageCardSimulate.UseVisualStyleBackColor = true;
            // 
            // _groupBoxSimulate
            // 
            resources.ApplyResources(this._groupBoxSimulate, "_groupBoxSimulate");
            this._groupBoxSimulate.Controls.Add(this._checkBoxTimeTest);
            this._groupBoxSimulate.Controls.Add(this._radioButtonDisable);
            this._groupBoxSimulate.Controls.Add(this._radioButtonSimulate);
            this._groupBoxSimulate.Controls.Add(this._buttonSimulate);
            this._groupBoxSimulate.Controls.Add(this._labelAcrSimulate);
            this._groupBoxSimulate.Controls.Add(this._comboBoxAcrSimulate);
            this._groupBoxSimulate.Name = "_groupBoxSimulate";
            this._groupBoxSimulate.TabStop = false;
            this._ToolTip.SetToolTip(this._groupBoxSimulate, resources.GetString("_groupBoxSimulate.ToolTip"));
            // 
            // _checkBoxTimeTest
            // 
            resources.ApplyResources(this._checkBoxTimeTest, "_checkBoxTimeTest");
            this._checkBoxTimeTest.Checked = true;
            this._checkBoxTimeTest.CheckState = System.Windows.Forms.CheckState.Checked;
            this._checkBoxTimeTest.Name = "_checkBoxTimeTest";
            this._ToolTip.SetToolTip(this._checkBoxTimeTest, resources.GetString("_checkBoxTimeTest.ToolTip"));
            this._checkBoxTimeTest.UseVisualStyleBackColor = true;
            // 
            // _radioButtonDisable
            // 
            resources.ApplyResources(this._radioButtonDisable, "_radioButtonDisable");
            this._radioButtonDisable.Name = "_radioButtonDisable";
            this._ToolTip.SetToolTip(this._radioButtonDisable, resources.GetString("_radioButtonDisable.ToolTip"));
            this._radioButtonDisable.UseVisualStyleBackColor = true;
            // 
            // _radioButtonSimulate
            // 
            resources.ApplyResources(this._radioButtonSimulate, "_radioButtonSimulate");
            this._radioButtonSimulate.Checked = true;
            this._radioButtonSimulate.Name = "_radioButtonSimulate";
            this._radioButtonSimulate.TabStop = true;
            this._ToolTip.SetToolTip(this._radioButtonSimulate, resources.GetString("_radioButtonSimulate.ToolTip"));
            this._radioButtonSimulate.UseVisualStyleBackColor = true;
            // 
            // _buttonSimulate
            // 
            resources.ApplyResources(this._buttonSimulate, "_buttonSimulate");
            this._buttonSimulate.Name = "_buttonSimulate";
            this._ToolTip.SetToolTip(this._buttonSimulate, resources.GetString("_buttonSimulate.ToolTip"));
            this._buttonSimulate.Click += new System.EventHandler(this._buttonSimulate_Click);
            // 
            // _labelAcrSimulate
            // 
            resources.ApplyResources(this._labelAcrSimulate, "_labelAcrSimulate");
            this._labelAcrSimulate.Name = "_labelAcrSimulate";
            this._ToolTip.SetToolTip(this._labelAcrSimulate, resources.GetString("_labelAcrSimulate.ToolTip"));
            // 
            // _comboBoxAcrSimulate
            // 
            resources.ApplyResources(this._comboBoxAcrSimulate, "_comboBoxAcrSimulate");
            this._comboBoxAcrSimulate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxAcrSimulate.FormattingEnabled = true;
            this._comboBoxAcrSimulate.Name = "_comboBoxAcrSimulate";
            this._ToolTip.SetToolTip(this._comboBoxAcrSimulate, resources.GetString("_comboBoxAcrSimulate.ToolTip"));
            // 
            // _tabPageAccessGrantDeny
            // 
            resources.ApplyResources(this._tabPageAccessGrantDeny, "_tabPageAccessGrantDeny");
            this._tabPageAccessGrantDeny.BackColor = System.Drawing.Color.White;
            this._tabPageAccessGrantDeny.Controls.Add(this._groupBoxGrantDeny);
            this._tabPageAccessGrantDeny.Name = "_tabPageAccessGrantDeny";
            this._ToolTip.SetToolTip(this._tabPageAccessGrantDeny, resources.GetString("_tabPageAccessGrantDeny.ToolTip"));
            this._tabPageAccessGrantDeny.UseVisualStyleBackColor = true;
            // 
            // _groupBoxGrantDeny
            // 
            resources.ApplyResources(this._groupBoxGrantDeny, "_groupBoxGrantDeny");
            this._groupBoxGrantDeny.Controls.Add(this._comboBoxAcrGrantDeny);
            this._groupBoxGrantDeny.Controls.Add(this._buttonGrantDenyAccess);
            this._groupBoxGrantDeny.Controls.Add(this._radioButtonDenyAccess);
            this._groupBoxGrantDeny.Controls.Add(this._radioButtonAllowAccess);
            this._groupBoxGrantDeny.Controls.Add(this._labelAcrGrantDeny);
            this._groupBoxGrantDeny.Name = "_groupBoxGrantDeny";
            this._groupBoxGrantDeny.TabStop = false;
            this._ToolTip.SetToolTip(this._groupBoxGrantDeny, resources.GetString("_groupBoxGrantDeny.ToolTip"));
            // 
            // _comboBoxAcrGrantDeny
            // 
            resources.ApplyResources(this._comboBoxAcrGrantDeny, "_comboBoxAcrGrantDeny");
            this._comboBoxAcrGrantDeny.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxAcrGrantDeny.FormattingEnabled = true;
            this._comboBoxAcrGrantDeny.Name = "_comboBoxAcrGrantDeny";
            this._ToolTip.SetToolTip(this._comboBoxAcrGrantDeny, resources.GetString("_comboBoxAcrGrantDeny.ToolTip"));
            // 
            // _buttonGrantDenyAccess
            // 
            resources.ApplyResources(this._buttonGrantDenyAccess, "_buttonGrantDenyAccess");
            this._buttonGrantDenyAccess.Name = "_buttonGrantDenyAccess";
            this._ToolTip.SetToolTip(this._buttonGrantDenyAccess, resources.GetString("_buttonGrantDenyAccess.ToolTip"));
            this._buttonGrantDenyAccess.Click += new System.EventHandler(this._buttonGrantDenyAccess_Click);
            // 
            // _radioButtonDenyAccess
            // 
            resources.ApplyResources(this._radioButtonDenyAccess, "_radioButtonDenyAccess");
            this._radioButtonDenyAccess.Name = "_radioButtonDenyAccess";
            this._ToolTip.SetToolTip(this._radioButtonDenyAccess, resources.GetString("_radioButtonDenyAccess.ToolTip"));
            this._radioButtonDenyAccess.UseVisualStyleBackColor = true;
            // 
            // _radioButtonAllowAccess
            // 
            resources.ApplyResources(this._radioButtonAllowAccess, "_radioButtonAllowAccess");
            this._radioButtonAllowAccess.Checked = true;
            this._radioButtonAllowAccess.Name = "_radioButtonAllowAccess";
            this._radioButtonAllowAccess.TabStop = true;
            this._ToolTip.SetToolTip(this._radioButtonAllowAccess, resources.GetString("_radioButtonAllowAccess.ToolTip"));
            this._radioButtonAllowAccess.UseVisualStyleBackColor = true;
            // 
            // _labelAcrGrantDeny
            // 
            resources.ApplyResources(this._labelAcrGrantDeny, "_labelAcrGrantDeny");
            this._labelAcrGrantDeny.Name = "_labelAcrGrantDeny";
            this._ToolTip.SetToolTip(this._labelAcrGrantDeny, resources.GetString("_labelAcrGrantDeny.ToolTip"));
            // 
            // _rangeValidatorUseCount
            // 
            this._rangeValidatorUseCount.ControlToValidate = this._maskedTextBoxUseCount;
            resources.ApplyResources(this._rangeValidatorUseCount, "_rangeValidatorUseCount");
            this._rangeValidatorUseCount.MaximumValue = "254";
            this._rangeValidatorUseCount.MinimumValue = "1";
            this._rangeValidatorUseCount.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _requiredFieldValidatorUseCount
            // 
            this._requiredFieldValidatorUseCount.ControlToValidate = this._maskedTextBoxUseCount;
            resources.ApplyResources(this._requiredFieldValidatorUseCount, "_requiredFieldValidatorUseCount");
            // 
            // _customValidatorPanel
            // 
            this._customValidatorPanel.ControlToValidate = this._comboBoxPanel;
            resources.ApplyResources(this._customValidatorPanel, "_customValidatorPanel");
            this._customValidatorPanel.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorPanel_Validating);
            // 
            // _customValidatorArea
            // 
            this._customValidatorArea.ControlToValidate = this._comboBoxArea;
            resources.ApplyResources(this._customValidatorArea, "_customValidatorArea");
            this._customValidatorArea.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorArea_Validating);
            // 
            // _customValidatorAcrSimulate
            // 
            this._customValidatorAcrSimulate.ControlToValidate = this._comboBoxAcrSimulate;
            resources.ApplyResources(this._customValidatorAcrSimulate, "_customValidatorAcrSimulate");
            this._customValidatorAcrSimulate.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorAcrSimulate_Validating);
            // 
            // _customValidatorAcrGrantDeny
            // 
            this._customValidatorAcrGrantDeny.ControlToValidate = this._comboBoxAcrGrantDeny;
            resources.ApplyResources(this._customValidatorAcrGrantDeny, "_customValidatorAcrGrantDeny");
            this._customValidatorAcrGrantDeny.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorAcrGrantDeny_Validating);
            // 
            // CardActions
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "CardActions";
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this._TabControlActions.ResumeLayout(false);
            this._TabPageStatus.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this._tabPagePanelSelection.ResumeLayout(false);
            this._tabPageUseLimitAntipassback.ResumeLayout(false);
            this._groupBoxAntipassback.ResumeLayout(false);
            this._groupBoxUseLimit.ResumeLayout(false);
            this._groupBoxUseLimit.PerformLayout();
            this._tabPageCardSimulate.ResumeLayout(false);
            this._groupBoxSimulate.ResumeLayout(false);
            this._groupBoxSimulate.PerformLayout();
            this._tabPageAccessGrantDeny.ResumeLayout(false);
            this._groupBoxGrantDeny.ResumeLayout(false);
            this._groupBoxGrantDeny.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorUseCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorUseCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPanel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorArea)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAcrSimulate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAcrGrantDeny)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion Component Designer generated code

        #region Windows Form Designer generated fields


        //########################################################

        private System.ComponentModel.IContainer components;
                
        private System.Windows.Forms.TabPage _tabPagePanelSelection;
        
        private System.Windows.Forms.TabPage _tabPageUseLimitAntipassback;

        private System.Windows.Forms.TabPage _tabPageCardSimulate;

        private System.Windows.Forms.GroupBox _groupBoxUseLimit;
        private System.Windows.Forms.TabPage _tabPageAccessGrantDeny;
        private System.Windows.Forms.Label _labelCardNumber;
        private System.Windows.Forms.Label _labelCardNumberTitle;
        private System.Windows.Forms.Label _labelCardholderName;
        private System.Windows.Forms.Label _labelCardholderNameTitle;


        private System.Windows.Forms.ComboBox _comboBoxPanel;
        private System.Windows.Forms.Label _labelScp;
        private System.Windows.Forms.ComboBox _comboBoxSite;
        private System.Windows.Forms.Label _labelSite;

        private System.Windows.Forms.GroupBox _groupBoxAntipassback;
        private System.Windows.Forms.Label _labelArea;
        //=================================================================
        protected System.Windows.Forms.ComboBox _comboBoxArea;
        private System.Windows.Forms.Button _buttonExecuteFreePass;
        /// <summary>
        /// Typed use count, held to 1..254 by the range validator and required by the
        /// required-field validator.
        /// </summary>
        private System.Windows.Forms.MaskedTextBox _maskedTextBoxUseCount;
        private System.Windows.Forms.RadioButton _radioButtonUnlimitedUse;
        private System.Windows.Forms.RadioButton _radioButtonEnterUseCount;
        private System.Windows.Forms.Button _buttonSetUseCount;
        private System.Windows.Forms.RadioButton _radioButtonNone;

        /// <summary>
        /// Limits are 1 and 254, leaving 0 and 255 to the None and Unlimited radios.
        /// </summary>
        private RangeValidator _rangeValidatorUseCount;
        private RequiredFieldValidator _requiredFieldValidatorUseCount;

        private System.Windows.Forms.GroupBox _groupBoxSimulate;
        private System.Windows.Forms.Button _buttonSimulate;
        private System.Windows.Forms.Label _labelAcrSimulate;
        //=================================================================
        protected System.Windows.Forms.ComboBox _comboBoxAcrSimulate;
        private System.Windows.Forms.RadioButton _radioButtonDisable;
        private System.Windows.Forms.RadioButton _radioButtonSimulate;
        /// <summary>
        /// Checked by default, so a simulate click waits for the panel clock unless the user clears
        /// it.
        /// </summary>
        private System.Windows.Forms.CheckBox _checkBoxTimeTest;

        private System.Windows.Forms.GroupBox _groupBoxGrantDeny;
        private System.Windows.Forms.RadioButton _radioButtonDenyAccess;
        private System.Windows.Forms.RadioButton _radioButtonAllowAccess;
        private System.Windows.Forms.Label _labelAcrGrantDeny;

        //=================================================================
        protected System.Windows.Forms.ComboBox _comboBoxAcrGrantDeny;
        private System.Windows.Forms.Button _buttonGrantDenyAccess;

        /// <summary>
        /// Custom validators for the panel, area and reader lists; their Validating handlers apply
        /// the null or -1 rule.
        /// </summary>
        private CustomValidator _customValidatorPanel;
        private CustomValidator _customValidatorArea;
        private CustomValidator _customValidatorAcrSimulate;
        private CustomValidator _customValidatorAcrGrantDeny;
        /// <summary>
        /// Hidden by the constructor; its click handler copies the card number label.
        /// </summary>
        private Button _buttonCopyToClipboard;
        #endregion Windows Form Designer generated fields

    }
}
