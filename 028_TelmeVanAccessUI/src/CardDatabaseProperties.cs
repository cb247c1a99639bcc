/*
 * Edits a CardDatabase object in a tabbed properties dialog built on PropertiesBase. The
 * constructor builds the controls and keeps the object. LoadControls fills the combo boxes and
 * copies the object's values into the controls. GetControls writes them back, turning trimmed text
 * with Convert.ToInt32 and check boxes into 0 or 1. Validators set up in InitializeComponent check
 * each field, and SelectTabInError brings forward the tab of the first failing group, while the
 * duress-mode handler resets the duress constant's allowed range. Errors go to
 * AppContext.One.ExHandler and are thrown on only when Handle returns true.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.LookupTables;
using TelmeVan.Extensions;
using TelmeVan.CustomValidation;

namespace TelmeVan.AccessUI
{
    /// <summary>
    ///  This Class used to construct UI components for Card Database Properties
    /// </summary>
    public class CardDatabaseProperties : PropertiesBase
    {
        #region Private Fields

        /// <summary>
        /// Upper bound of the duress PIN constant in both Add and Append modes. It is a string
        /// because the range validator's bounds are assigned as strings and compared as integers.
        /// </summary>
        private const string PIN_DURESS_MAX = "9";

        /// <summary>
        /// Lower bound in Add mode, so Add accepts 1 to 9.
        /// </summary>
        private const string PIN_DURESS_ADD_MIN = "1";

        /// <summary>
        /// Lower bound in Append mode, so Append accepts 0 to 9.
        /// </summary>
        private const string PIN_DURESS_APPEND_MIN = "0";

        /// <summary>
        /// Text put in the duress constant box for None and Append. None also uses it as both
        /// validator bounds, so "0" is the only value that passes.
        /// </summary>
        private const string DEFAULT_VALUE = "0";

        /// <summary>
        /// Starting text for Add mode. It equals the Add minimum, so the box is valid as soon as
        /// the mode is chosen.
        /// </summary>
        private const string DEFAULT_VALUE_ADD = "1";

        /// <summary>
        /// Column name that LoadControls also sets as DisplayMember. Both uses must stay identical
        /// or the combo cannot find the column.
        /// </summary>
        private const string HOST_RESPONSE_COLUMN_DISPLAY = "Display";

        /// <summary>
        /// Column name that LoadControls also sets as ValueMember. SelectedValue reads and writes
        /// the Int32 in this column.
        /// </summary>
        private const string HOST_RESPONSE_COLUMN_VALUE = "Value";

        /// <summary>
        /// Inclusive lower end of the timeout loop. With 2 to 32, the combo gets 31 rows.
        /// </summary>
        private const int HOST_RESPONSE_MIN_TIME = 2;

        /// <summary>
        /// Inclusive upper end of the timeout loop.
        /// </summary>
        private const int HOST_RESPONSE_MAX_TIME = 32;

        /// <summary>
        /// Timeout preselected before the object's own value is applied, so it shows only until
        /// that later assignment replaces it.
        /// </summary>
        private const int HOST_RESPONSE_DEFAULT_TIMEOUT = 5;

        // Reference to Business Access Object. 
        private CardDatabase _CardDatabase;


        // Required by designer

        private System.ComponentModel.IContainer components;


        // Controls

        // Main tab
        private System.Windows.Forms.TextBox _TextBoxMaxCards;
        private System.Windows.Forms.TextBox _TextBoxUserLevel;
        private System.Windows.Forms.TextBox _TextBoxAccessLevels;
        private System.Windows.Forms.Label _LabelMaxCards;
        private System.Windows.Forms.TextBox _TextBoxMaxTimezones;
        private System.Windows.Forms.Label _LabelMaxTimezones;
        private System.Windows.Forms.Label _LabelAccessLevels;
        private System.Windows.Forms.Label _LabelHostResponseTimeout;
        private System.Windows.Forms.Label _LabelUserLevel;

        // Tabs
        private System.Windows.Forms.TabPage _TabPageSpecialFields;
        private System.Windows.Forms.TabPage _TabPageAcrFields;
        private System.Windows.Forms.TabPage _TabPageRecordValidation;

        // Tab Door Only Controls
        private System.Windows.Forms.TextBox _TextBoxAssetGroup;
        private System.Windows.Forms.CheckBox _CheckBoxUseLimit;
        private System.Windows.Forms.CheckBox _CheckBoxApbTime;
        private System.Windows.Forms.CheckBox _CheckBoxApbLocation;
        private System.Windows.Forms.Label _LabelAssetGroup;

        // ACA / VISITOR Record Validation Tab Controls
        private System.Windows.Forms.ComboBox _ComboBoxUpgradeDate;
        private System.Windows.Forms.ComboBox _ComboBoxVacationDate;
        private System.Windows.Forms.ComboBox _ComboBoxDeactivationDate;
        private System.Windows.Forms.ComboBox _ComboBoxActivationDate;
        private System.Windows.Forms.Label _LabelUpgradeDate;
        private System.Windows.Forms.Label _LabelDeactivationDate;
        private System.Windows.Forms.Label _LabelVacationDate;
        private System.Windows.Forms.Label _LabelActivationDate;

        // ACA / VISITOR Special Controls
        private System.Windows.Forms.TextBox _TextBoxDuressPinConstant;
        private System.Windows.Forms.TextBox _TextBoxPinDigits;
        private System.Windows.Forms.ComboBox _ComboBoxIssueCode;
        private System.Windows.Forms.GroupBox _GroupBoxPinCode;
        private System.Windows.Forms.ComboBox _ComboBoxCardIDSize;
        private System.Windows.Forms.ComboBox _ComboBoxDuressPinMode;
        private System.Windows.Forms.Label _LabelPinConstant;
        private System.Windows.Forms.Label _LabelDuressPinMode;
        private System.Windows.Forms.Label _LabelPinDigits;
        private System.Windows.Forms.Label _LabelCardIDSize;
        private System.Windows.Forms.Label _LabelIssueCode;
        /// <summary>
        /// Validators are bound to their text boxes in InitializeComponent. SelectTabInError reads
        /// their IsValid flags to decide which tab to show.
        /// </summary>
        private RequiredFieldValidator _RequiredFieldValidatorMaxCards;
        private RangeValidator _RangeValidatorUserLevels;
        private RequiredFieldValidator _RequiredFieldValidatorAccessLevels;
        private RangeValidator _RangeValidatorDuressPinConstant;
        private RangeValidator _RangeValidatorPinDigits;
        private RequiredFieldValidator _RequiredFieldValidatorUserLevel;
        private RequiredFieldValidator _RequiredFieldValidatorMaxTimezone;
        private RequiredFieldValidator _RequiredFieldValidatorPinDigits;
        private RequiredFieldValidator _RequiredFieldValidatorDuressPin;
        private RequiredFieldValidator _RequiredFieldValidatorAssetGroup;
        private RangeValidator _RangeValidatorAssetGroup;
        private RangeValidator _RangeValidatorMaxTimezones;
        /// <summary>
        /// Wired to _CustomValidatorMaxCards_Validating, which sets the result instead of a fixed
        /// range.
        /// </summary>
        private CustomValidator _CustomValidatorMaxCards;
        private GroupBox _GroupBoxDoorInfo;
        private GroupBox _GroupBoxDoorElevatorInfo;
        private HelpProvider helpProvider1;
        /// <summary>
        /// A drop-down list filled from a DataTable in LoadControls. Its value is the Int32 seconds
        /// column.
        /// </summary>
        private ComboBox _comboHostResponseTimeout;
        private Label _LabelEncodedLength;
        private TextBox _TextBoxEncodedLength;
        /// <summary>
        /// Limits the encoded card length text to the integers 0 to 32.
        /// </summary>
        private RangeValidator _RangeValidatorEncodedLength;
        private RequiredFieldValidator _RequiredFieldValidatorEncodedLength;
        private Label _labelBytes;
        private CheckBox _checkBoxUseAccessExceptionList;
        /// <summary>
        /// Limits access levels per card to the integers 1 to 32.
        /// </summary>
        private RangeValidator _RangeValidatorAccessLevels;

        #endregion

        #region Constructor

        /// <summary>
        /// Constructor
        /// </summary>
        [Localizable(false)]
        public CardDatabaseProperties(CardDatabase cardDatabase, bool isEditMode)
        {
            // Must run first, because it creates helpProvider1 and the validators that the lines
            // below and later methods use.
            InitializeComponent();

            // Create member variables for all the passed parameters
            _AccessObject = cardDatabase;
            // _AccessObject is the base class's reference. The typed _CardDatabase is the one
            // LoadControls and GetControls read and write.
            _CardDatabase = cardDatabase;
            // The help file is looked up in a subfolder named after the current UI culture. For
            // example, culture en-US gives StartupPath\en-US\IDentiHelp.chm.
            helpProvider1.HelpNamespace = Application.StartupPath + @"\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";
            this.IsEditMode = isEditMode;
        }
        #endregion

        #region Bind Controllers

        /// <summary>
        /// Loads the data from the BO into the UI controls.
        /// Overridden from PropertiesBase
        /// </summary>
        [Localizable(false)]
        protected override void LoadControls()
        {
            // A new table is built on each call and becomes the timeout combo's data source.
            System.Data.DataTable table = new System.Data.DataTable("Host Response");

            try
            {
               // load the combobox
                table.Columns.Add(HOST_RESPONSE_COLUMN_VALUE, typeof(System.Int32));
                table.Columns.Add(HOST_RESPONSE_COLUMN_DISPLAY, typeof(System.String));

                // Adds one row per whole second from 2 to 32 inclusive.
                for (int i = HOST_RESPONSE_MIN_TIME; i <= HOST_RESPONSE_MAX_TIME; i++)
                {
                    // Each row pairs the integer with its display text. For example, 5 becomes "5
                    // " followed by the seconds suffix from resources.
                    table.Rows.Add(new object[] { i, i.ToString() + " " + ResConstants.DisplayMemberSeconds });
                }

                // Binds through the table's DefaultView, then names the display and value columns
                // so that SelectedValue works in seconds.
                _comboHostResponseTimeout.DataSource = table.DefaultView;

                // Set the display member and the value member for the combobox
                _comboHostResponseTimeout.DisplayMember = HOST_RESPONSE_COLUMN_DISPLAY;
                _comboHostResponseTimeout.ValueMember = HOST_RESPONSE_COLUMN_VALUE;
                _comboHostResponseTimeout.SelectedValue = HOST_RESPONSE_DEFAULT_TIMEOUT;

                // The lookup lists are loaded before any SelectedValue is set below, so the stored
                // codes have items to match.
                LookupTable.SetLookupTableToCombobox(this._ComboBoxIssueCode, LookupTable.IssueCode);
                LookupTable.SetLookupTableToCombobox(this._ComboBoxActivationDate, LookupTable.DateType);
                LookupTable.SetLookupTableToCombobox(this._ComboBoxDeactivationDate, LookupTable.DateType);
                LookupTable.SetLookupTableToCombobox(this._ComboBoxVacationDate, LookupTable.DateType);
                // Filling this combo and later setting its SelectedValue can raise
                // SelectedIndexChanged. That handler overwrites the duress constant text, which is
                // why the constant is assigned only after the mode.
                LookupTable.SetLookupTableToCombobox(this._ComboBoxDuressPinMode, LookupTable.PinDuressMode);
                LookupTable.SetLookupTableToCombobox(this._ComboBoxCardIDSize, LookupTable.CardIDSize);

                // Bind data to controls
                this._TextBoxName.Text = this._CardDatabase.Name;
                this._TextBoxDescription.Text = this._CardDatabase.Description;
                this._TextBoxMaxCards.Text = this._CardDatabase.NumberOfCards.ToString();
                this._ComboBoxIssueCode.SelectedValue = this._CardDatabase.StoreIssueCode;
                this._TextBoxUserLevel.Text = this._CardDatabase.NumberOfUserLevels.ToString();
                this._TextBoxAccessLevels.Text = this._CardDatabase.AccessLevelsPerCard.ToString();
                this._TextBoxMaxTimezones.Text = this._CardDatabase.PrecisionAccessTimezones.ToString();
                this._comboHostResponseTimeout.SelectedValue = this._CardDatabase.HostResponseTimeout;
                // Stored integer flags become check states: any nonzero value checks the box.
                this._checkBoxUseAccessExceptionList.Checked = Convert.ToBoolean(this._CardDatabase.AccessExceptionList);
                this._TextBoxAssetGroup.Text = this._CardDatabase.StoreAssetGroups.ToString();
                // Setting the mode first lets the handler adjust the validator range and enabled
                // state. The next line then restores the stored constant over the handler's
                // default text.
                this._ComboBoxDuressPinMode.SelectedValue = this._CardDatabase.PinDigits_DuressPinMode;
                this._TextBoxDuressPinConstant.Text = this._CardDatabase.PinDigits_DuressPinConstant.ToString();
                this._ComboBoxCardIDSize.SelectedValue = this._CardDatabase.PinDigits_CardIDSize;
                this._TextBoxPinDigits.Text = this._CardDatabase.PinDigits_NumberOfPinDigits.ToString();
                this._TextBoxEncodedLength.Text = this._CardDatabase.EncodedCardLength.ToString();
                this._CheckBoxUseLimit.Checked = Convert.ToBoolean(this._CardDatabase.StoreUseLimit);
                this._CheckBoxApbLocation.Checked = Convert.ToBoolean(this._CardDatabase.StoreAntipassbackLoc);
                this._CheckBoxApbTime.Checked = Convert.ToBoolean(this._CardDatabase.SupportTimedAntipassback);
                this._ComboBoxActivationDate.SelectedValue = this._CardDatabase.StoreActivationDate;
                this._ComboBoxDeactivationDate.SelectedValue = this._CardDatabase.StoreExpirationDate;
                this._ComboBoxVacationDate.SelectedValue = this._CardDatabase.StoreVacationDate;
                this._ComboBoxUpgradeDate.SelectedValue = this._CardDatabase.StoreUpgradeDate;
            }
            catch (IDDataException exData)
            {
                // Data-layer errors are given to the shared handler, and the original exception is
                // rethrown only if Handle asks for it.
                if (AppContext.One.ExHandler.Handle(exData))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Any other failure is traced and wrapped with the load-failure message. If the
                // handler does not ask for a throw, it is swallowed and the controls stay partly
                // filled.
                ex.WriteToTrace();
                var agex = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(agex))
                {
                    throw agex;
                }
            }
        }

        /// <summary>
        /// Gets the data from the UI and places it into the BO.
        /// Overridden from PropertiesBase
        /// </summary>
        protected override void GetControls()
        {
            // Values are written field by field, so a conversion failure partway leaves the
            // earlier fields already updated on the object.
            try
            {
                this._CardDatabase.Name = this._TextBoxName.Text.Trim();
                this._CardDatabase.Description = this._TextBoxDescription.Text.Trim();
                // Convert.ToInt32 throws FormatException on empty or non-numeric text and
                // OverflowException beyond the Int32 range. The catch below turns either into the
                // save-failure exception.
                this._CardDatabase.NumberOfCards = Convert.ToInt32(this._TextBoxMaxCards.Text.Trim());
                // Convert.ToInt32 on a null SelectedValue gives 0, so a combo with no selection
                // stores 0.
                this._CardDatabase.StoreIssueCode = Convert.ToInt32(this._ComboBoxIssueCode.SelectedValue);
                this._CardDatabase.NumberOfUserLevels = Convert.ToInt32(this._TextBoxUserLevel.Text.Trim());
                this._CardDatabase.AccessLevelsPerCard = Convert.ToInt32(this._TextBoxAccessLevels.Text.Trim());
                this._CardDatabase.PrecisionAccessTimezones = Convert.ToInt32(this._TextBoxMaxTimezones.Text.Trim());
                this._CardDatabase.HostResponseTimeout = Convert.ToInt32(this._comboHostResponseTimeout.SelectedValue);
                // Converting the check state gives 1 for checked and 0 for unchecked.
                this._CardDatabase.AccessExceptionList = Convert.ToInt32(this._checkBoxUseAccessExceptionList.Checked);
                this._CardDatabase.StoreAssetGroups = Convert.ToInt32(this._TextBoxAssetGroup.Text.Trim());
                this._CardDatabase.PinDigits_DuressPinMode = Convert.ToInt32(this._ComboBoxDuressPinMode.SelectedValue);
                this._CardDatabase.PinDigits_DuressPinConstant = Convert.ToInt32(this._TextBoxDuressPinConstant.Text.Trim());
                this._CardDatabase.PinDigits_CardIDSize = Convert.ToInt32(this._ComboBoxCardIDSize.SelectedValue); 
                this._CardDatabase.PinDigits_NumberOfPinDigits = Convert.ToInt32(this._TextBoxPinDigits.Text.Trim());
                this._CardDatabase.EncodedCardLength = Convert.ToInt32(this._TextBoxEncodedLength.Text.Trim());
                // These if/else blocks store the three check boxes as 1 or 0, the same mapping
                // LoadControls reverses with Convert.ToBoolean.
                if (this._CheckBoxUseLimit.Checked)
                {
                    this._CardDatabase.StoreUseLimit = 1;
                }
                else
                {
                    this._CardDatabase.StoreUseLimit = 0;
                }
                if (this._CheckBoxApbLocation.Checked)
                {
                    this._CardDatabase.StoreAntipassbackLoc = 1;
                }
                else
                {
                    this._CardDatabase.StoreAntipassbackLoc = 0;
                }
                if (this._CheckBoxApbTime.Checked)
                {
                    this._CardDatabase.SupportTimedAntipassback = 1;
                }
                else
                {
                    this._CardDatabase.SupportTimedAntipassback = 0;
                }
                this._CardDatabase.StoreActivationDate = Convert.ToInt32(this._ComboBoxActivationDate.SelectedValue);
                this._CardDatabase.StoreExpirationDate = Convert.ToInt32(this._ComboBoxDeactivationDate.SelectedValue);
                this._CardDatabase.StoreVacationDate = Convert.ToInt32(this._ComboBoxVacationDate.SelectedValue);
                // The upgrade-date combo's selection is not read here. The stored value is set to
                // 0 whatever is chosen.
                this._CardDatabase.StoreUpgradeDate = 0;
            }
            catch (Exception ex)
            {
                // Traced and wrapped with the save-failure message, then thrown only when the
                // handler returns true.
                ex.WriteToTrace();
                var agex = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(agex))
                {
                    throw agex;
                }
            }
        }

        /// <summary>
        /// Select the tab with the error.
        /// Overriden from PropertiesBase
        /// </summary>
        protected override void SelectTabInError()
        {
            // If the name or PIN settings are a problem, select the Main tab
            if (!this._RangeValidatorDuressPinConstant.IsValid ||
                !this._RangeValidatorPinDigits.IsValid ||
                !this._RequiredFieldValidatorDuressPin.IsValid ||
                !this._RequiredFieldValidatorPinDigits.IsValid ||
                !this._RequiredFieldValidatorName.IsValid)
            {
                // The groups are checked in order: main-tab fields first, then special fields,
                // then the door fields. The first group with a failing validator decides the tab.
                this._TabControlProperties.SelectedTab = this._TabPageMain;
            }
            else if (
                !this._RangeValidatorAccessLevels.IsValid ||
                !this._RangeValidatorUserLevels.IsValid ||
                !this._RangeValidatorMaxTimezones.IsValid ||
                !this._CustomValidatorMaxCards.IsValid ||
                !this._RequiredFieldValidatorAccessLevels.IsValid ||
                !this._RequiredFieldValidatorUserLevel.IsValid ||
                !this._RequiredFieldValidatorMaxTimezone.IsValid ||
                !this._RequiredFieldValidatorMaxCards.IsValid)
            {
                // Reached only when every main-tab validator in the first condition passed.
                this._TabControlProperties.SelectedTab = this._TabPageSpecialFields;
            }
            else
            {
                // Select the door fields tab
                if (!this._RangeValidatorAssetGroup.IsValid ||
                    !this._RequiredFieldValidatorAssetGroup.IsValid)
                {
                    // If no listed validator fails, the currently selected tab is left unchanged.
                    this._TabControlProperties.SelectedTab = this._TabPageAcrFields;
                }
            }
        }
        #endregion

        #region Dispose

        /// <summary>
        /// Dispose method for the form.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose( bool disposing )
        {
            // Only an explicit Dispose call passes true. Finalization skips releasing the designer
            // container.
            if( disposing )
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            // The base class still gets the call in both cases so it can release what it owns.
            base.Dispose( disposing );
        }
        #endregion


        #region Event Handlers

        /// <summary>
        /// The PIN Duress Mode has been changed.  Make sure the required field validators are set correctly.
        /// </summary>
        private void _ComboBoxDuressPinMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // The items come from the lookup table binding. An item of another type makes the
                // cast throw, which the catch below handles.
                IDDescriptionLookupTable option = (IDDescriptionLookupTable)_ComboBoxDuressPinMode.SelectedItem;
                // SelectedItem is null while nothing is selected, and then the box and validator
                // are left as they are.
                if (option != null)
                {
                    switch (option.ID)
                    {
                        // None: the constant is forced to 0 and the box is disabled. The range 0
                        // to 0 means only "0" passes, and Validate refreshes the validator's state
                        // at once.
                        case 0: // None
                            this._TextBoxDuressPinConstant.Text = DEFAULT_VALUE;
                            this._TextBoxDuressPinConstant.Enabled = false;
                            this._RangeValidatorDuressPinConstant.MaximumValue = DEFAULT_VALUE;
                            this._RangeValidatorDuressPinConstant.MinimumValue = DEFAULT_VALUE;
                            ((CustomValidation.BaseValidator)this._RangeValidatorDuressPinConstant).Validate();
                            break;
                        // Add: the box is enabled with text "1", and values 1 to 9 pass, with the
                        // Add-specific error message.
                        case 1: // Add
                            this._TextBoxDuressPinConstant.Text = DEFAULT_VALUE_ADD;
                            this._TextBoxDuressPinConstant.Enabled = true;
                            this._RangeValidatorDuressPinConstant.MaximumValue = PIN_DURESS_MAX;
                            this._RangeValidatorDuressPinConstant.MinimumValue = PIN_DURESS_ADD_MIN;
                            ((CustomValidation.BaseValidator)this._RangeValidatorDuressPinConstant).ErrorMessage = ResConstants.ValidateCardDatabaseDuressPinAdd;
                            ((CustomValidation.BaseValidator)this._RangeValidatorDuressPinConstant).Validate();
                            break;
                        // Append: the box is enabled with text "0", and values 0 to 9 pass, with
                        // the Append-specific message. IDs other than 0, 1 and 2 change nothing.
                        case 2: // Append
                            this._TextBoxDuressPinConstant.Text = DEFAULT_VALUE;
                            this._TextBoxDuressPinConstant.Enabled = true;
                            this._RangeValidatorDuressPinConstant.MaximumValue = PIN_DURESS_MAX;
                            this._RangeValidatorDuressPinConstant.MinimumValue = PIN_DURESS_APPEND_MIN;
                            ((CustomValidation.BaseValidator)this._RangeValidatorDuressPinConstant).ErrorMessage = ResConstants.ValidateCardDatabaseDuressPinAppend;
                            ((CustomValidation.BaseValidator)this._RangeValidatorDuressPinConstant).Validate();
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // After the shared handler sees the error, the base class's dialog error routine
                // runs.
                AppContext.One.ExHandler.Handle(ex);
                base.HandlePropertiesDialogError();
            }
        }

        /// <summary>
        /// Check Max Number of Cards - do not allow negative numbers and numbers greater then
        /// Max Int 32.
        /// </summary>
        private void _CustomValidatorMaxCards_Validating(object sender, CustomValidation.CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // Convert.ToUInt32 throws on empty, non-numeric or negative text such as "-1", and
                // the catch marks each of these invalid.
                uint number = Convert.ToUInt32(this._TextBoxMaxCards.Text.Trim());
                // The upper check matches the Int32 conversion in GetControls. For example,
                // "2147483648" parses as a uint but exceeds Int32.MaxValue, so it is rejected
                // here.
                if (number >= 0 && number <= Int32.MaxValue)
                {
                    e.Valid = true;
                }
                else
                {
                    e.Valid = false;
                }
            }
            catch
            {
                // Any parse failure counts as invalid, so the validator never lets an exception
                // escape.
                e.Valid = false;
            }
        }
        #endregion

        #region Windows Form Designer Generated Code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CardDatabaseProperties));
            this._RequiredFieldValidatorMaxCards = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._TextBoxMaxCards = new System.Windows.Forms.TextBox();
            this._RangeValidatorUserLevels = new TelmeVan.CustomValidation.RangeValidator();
            this._TextBoxUserLevel = new System.Windows.Forms.TextBox();
            this._RequiredFieldValidatorAccessLevels = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._TextBoxAccessLevels = new System.Windows.Forms.TextBox();
            this._RangeValidatorDuressPinConstant = new TelmeVan.CustomValidation.RangeValidator();
            this._TextBoxDuressPinConstant = new System.Windows.Forms.TextBox();
            this._RangeValidatorPinDigits = new TelmeVan.CustomValidation.RangeValidator();
            this._TextBoxPinDigits = new System.Windows.Forms.TextBox();
            this._TabPageSpecialFields = new System.Windows.Forms.TabPage();
            this._comboHostResponseTimeout = new System.Windows.Forms.ComboBox();
            this._LabelMaxCards = new System.Windows.Forms.Label();
            this._TextBoxMaxTimezones = new System.Windows.Forms.TextBox();
            this._LabelMaxTimezones = new System.Windows.Forms.Label();
            this._LabelAccessLevels = new System.Windows.Forms.Label();
            this._LabelHostResponseTimeout = new System.Windows.Forms.Label();
            this._LabelUserLevel = new System.Windows.Forms.Label();
            this._TabPageAcrFields = new System.Windows.Forms.TabPage();
            this._GroupBoxDoorElevatorInfo = new System.Windows.Forms.GroupBox();
            this._CheckBoxUseLimit = new System.Windows.Forms.CheckBox();
            this._GroupBoxDoorInfo = new System.Windows.Forms.GroupBox();
            this._CheckBoxApbLocation = new System.Windows.Forms.CheckBox();
            this._CheckBoxApbTime = new System.Windows.Forms.CheckBox();
            this._TextBoxAssetGroup = new System.Windows.Forms.TextBox();
            this._LabelAssetGroup = new System.Windows.Forms.Label();
            this._TabPageRecordValidation = new System.Windows.Forms.TabPage();
            this._ComboBoxUpgradeDate = new System.Windows.Forms.ComboBox();
            this._ComboBoxVacationDate = new System.Windows.Forms.ComboBox();
            this._ComboBoxDeactivationDate = new System.Windows.Forms.ComboBox();
            this._ComboBoxActivationDate = new System.Windows.Forms.ComboBox();
            this._LabelUpgradeDate = new System.Windows.Forms.Label();
            this._LabelDeactivationDate = new System.Windows.Forms.Label();
            this._LabelVacationDate = new System.Windows.Forms.Label();
            this._LabelActivationDate = new System.Windows.Forms.Label();
            this._ComboBoxIssueCode = new System.Windows.Forms.ComboBox();
            this._GroupBoxPinCode = new System.Windows.Forms.GroupBox();
            this._ComboBoxDuressPinMode = new System.Windows.Forms.ComboBox();
            this._LabelPinConstant = new System.Windows.Forms.Label();
            this._LabelDuressPinMode = new System.Windows.Forms.Label();
            this._LabelPinDigits = new System.Windows.Forms.Label();
            this._ComboBoxCardIDSize = new System.Windows.Forms.ComboBox();
            this._LabelCardIDSize = new System.Windows.Forms.Label();
            this._LabelIssueCode = new System.Windows.Forms.Label();
            this._RangeValidatorAccessLevels = new TelmeVan.CustomValidation.RangeValidator();
            this._RequiredFieldValidatorUserLevel = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorMaxTimezone = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorPinDigits = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorDuressPin = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorAssetGroup = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RangeValidatorAssetGroup = new TelmeVan.CustomValidation.RangeValidator();
            this._RangeValidatorMaxTimezones = new TelmeVan.CustomValidation.RangeValidator();
            this._CustomValidatorMaxCards = new TelmeVan.CustomValidation.CustomValidator();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._LabelEncodedLength = new System.Windows.Forms.Label();
            this._TextBoxEncodedLength = new System.Windows.Forms.TextBox();
            this._labelBytes = new System.Windows.Forms.Label();
            this._RangeValidatorEncodedLength = new TelmeVan.CustomValidation.RangeValidator();
            this._RequiredFieldValidatorEncodedLength = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._checkBoxUseAccessExceptionList = new System.Windows.Forms.CheckBox();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorMaxCards)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorUserLevels)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorAccessLevels)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorDuressPinConstant)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorPinDigits)).BeginInit();
            this._TabPageSpecialFields.SuspendLayout();
            this._TabPageAcrFields.SuspendLayout();
            this._GroupBoxDoorElevatorInfo.SuspendLayout();
            this._GroupBoxDoorInfo.SuspendLayout();
            this._TabPageRecordValidation.SuspendLayout();
            this._GroupBoxPinCode.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorAccessLevels)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorUserLevel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorMaxTimezone)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorPinDigits)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorDuressPin)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorAssetGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorAssetGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorMaxTimezones)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorMaxCards)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorEncodedLength)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorEncodedLength)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._TabControlProperties.Controls.Add(this._TabPageSpecialFields);
            this._TabControlProperties.Controls.Add(this._TabPageRecordValidation);
            this._TabControlProperties.Controls.Add(this._TabPageAcrFields);
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageAcrFields, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageRecordValidation, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPagePermissions, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageSpecialFields, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._labelBytes);
            this._TabPageMain.Controls.Add(this._TextBoxEncodedLength);
            this._TabPageMain.Controls.Add(this._LabelEncodedLength);
            this._TabPageMain.Controls.Add(this._TextBoxPinDigits);
            this._TabPageMain.Controls.Add(this._ComboBoxIssueCode);
            this._TabPageMain.Controls.Add(this._GroupBoxPinCode);
            this._TabPageMain.Controls.Add(this._ComboBoxCardIDSize);
            this._TabPageMain.Controls.Add(this._LabelIssueCode);
            this._TabPageMain.Controls.Add(this._LabelPinDigits);
            this._TabPageMain.Controls.Add(this._LabelCardIDSize);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelCardIDSize, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelPinDigits, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelIssueCode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxCardIDSize, 0);
            this._TabPageMain.Controls.SetChildIndex(this._GroupBoxPinCode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxIssueCode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxPinDigits, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelEncodedLength, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxEncodedLength, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelBytes, 0);
            // 
            // _TextBoxDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            // 
            // _TextBoxName
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            // 
            // _LabelImage
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            // 
            // _LabelInstructions
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _ButtonCancel
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            // 
            // _ButtonOK
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            // 
            // _LabelDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _RequiredFieldValidatorMaxCards
            // 
            this._RequiredFieldValidatorMaxCards.ControlToValidate = this._TextBoxMaxCards;
            resources.ApplyResources(this._RequiredFieldValidatorMaxCards, "_RequiredFieldValidatorMaxCards");
            // 
            // _TextBoxMaxCards
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxMaxCards, resources.GetString("_TextBoxMaxCards.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxMaxCards, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxMaxCards.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxMaxCards, "_TextBoxMaxCards");
            this._TextBoxMaxCards.Name = "_TextBoxMaxCards";
            this.helpProvider1.SetShowHelp(this._TextBoxMaxCards, ((bool)(resources.GetObject("_TextBoxMaxCards.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxMaxCards, resources.GetString("_TextBoxMaxCards.ToolTip"));
            // 
            // _RangeValidatorUserLevels
            // 
            this._RangeValidatorUserLevels.ControlToValidate = this._TextBoxUserLevel;
            resources.ApplyResources(this._RangeValidatorUserLevels, "_RangeValidatorUserLevels");
            this._RangeValidatorUserLevels.MaximumValue = "7";
            this._RangeValidatorUserLevels.MinimumValue = "0";
            this._RangeValidatorUserLevels.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _TextBoxUserLevel
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxUserLevel, resources.GetString("_TextBoxUserLevel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxUserLevel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxUserLevel.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxUserLevel, "_TextBoxUserLevel");
            this._TextBoxUserLevel.Name = "_TextBoxUserLevel";
            this.helpProvider1.SetShowHelp(this._TextBoxUserLevel, ((bool)(resources.GetObject("_TextBoxUserLevel.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxUserLevel, resources.GetString("_TextBoxUserLevel.ToolTip"));
            // 
            // _RequiredFieldValidatorAccessLevels
            // 
            this._RequiredFieldValidatorAccessLevels.ControlToValidate = this._TextBoxAccessLevels;
            resources.ApplyResources(this._RequiredFieldValidatorAccessLevels, "_RequiredFieldValidatorAccessLevels");
            // 
            // _TextBoxAccessLevels
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxAccessLevels, resources.GetString("_TextBoxAccessLevels.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxAccessLevels, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxAccessLevels.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxAccessLevels, "_TextBoxAccessLevels");
            this._TextBoxAccessLevels.Name = "_TextBoxAccessLevels";
            this.helpProvider1.SetShowHelp(this._TextBoxAccessLevels, ((bool)(resources.GetObject("_TextBoxAccessLevels.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxAccessLevels, resources.GetString("_TextBoxAccessLevels.ToolTip"));
            // 
            // _RangeValidatorDuressPinConstant
            // 
            this._RangeValidatorDuressPinConstant.ControlToValidate = this._TextBoxDuressPinConstant;
            resources.ApplyResources(this._RangeValidatorDuressPinConstant, "_RangeValidatorDuressPinConstant");
            this._RangeValidatorDuressPinConstant.MaximumValue = "0";
            this._RangeValidatorDuressPinConstant.MinimumValue = "0";
            this._RangeValidatorDuressPinConstant.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _TextBoxDuressPinConstant
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDuressPinConstant, resources.GetString("_TextBoxDuressPinConstant.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDuressPinConstant, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDuressPinConstant.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxDuressPinConstant, "_TextBoxDuressPinConstant");
            this._TextBoxDuressPinConstant.Name = "_TextBoxDuressPinConstant";
            this.helpProvider1.SetShowHelp(this._TextBoxDuressPinConstant, ((bool)(resources.GetObject("_TextBoxDuressPinConstant.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxDuressPinConstant, resources.GetString("_TextBoxDuressPinConstant.ToolTip"));
            // 
            // _RangeValidatorPinDigits
            // 
            this._RangeValidatorPinDigits.ControlToValidate = this._TextBoxPinDigits;
            resources.ApplyResources(this._RangeValidatorPinDigits, "_RangeValidatorPinDigits");
            this._RangeValidatorPinDigits.MaximumValue = "15";
            this._RangeValidatorPinDigits.MinimumValue = "0";
            this._RangeValidatorPinDigits.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _TextBoxPinDigits
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxPinDigits, resources.GetString("_TextBoxPinDigits.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxPinDigits, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxPinDigits.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxPinDigits, "_TextBoxPinDigits");
            this._TextBoxPinDigits.Name = "_TextBoxPinDigits";
            this.helpProvider1.SetShowHelp(this._TextBoxPinDigits, ((bool)(resources.GetObject("_TextBoxPinDigits.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxPinDigits, resources.GetString("_TextBoxPinDigits.ToolTip"));
            // 
            // _TabPageSpecialFields
            // 
            this._TabPageSpecialFields.BackColor = System.Drawing.Color.White;
            this._TabPageSpecialFields.Controls.Add(this._checkBoxUseAccessExceptionList);
            this._TabPageSpecialFields.Controls.Add(this._comboHostResponseTimeout);
            this._TabPageSpecialFields.Controls.Add(this._TextBoxMaxCards);
            this._TabPageSpecialFields.Controls.Add(this._LabelMaxCards);
            this._TabPageSpecialFields.Controls.Add(this._TextBoxMaxTimezones);
            this._TabPageSpecialFields.Controls.Add(this._TextBoxAccessLevels);
            this._TabPageSpecialFields.Controls.Add(this._LabelMaxTimezones);
            this._TabPageSpecialFields.Controls.Add(this._LabelAccessLevels);
            this._TabPageSpecialFields.Controls.Add(this._TextBoxUserLevel);
            this._TabPageSpecialFields.Controls.Add(this._LabelHostResponseTimeout);
            this._TabPageSpecialFields.Controls.Add(this._LabelUserLevel);
            this.helpProvider1.SetHelpKeyword(this._TabPageSpecialFields, resources.GetString("_TabPageSpecialFields.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageSpecialFields, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageSpecialFields.HelpNavigator"))));
            resources.ApplyResources(this._TabPageSpecialFields, "_TabPageSpecialFields");
            this._TabPageSpecialFields.Name = "_TabPageSpecialFields";
            this.helpProvider1.SetShowHelp(this._TabPageSpecialFields, ((bool)(resources.GetObject("_TabPageSpecialFields.ShowHelp"))));
            // 
            // _comboHostResponseTimeout
            // 
            this._comboHostResponseTimeout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboHostResponseTimeout.FormattingEnabled = true;
            resources.ApplyResources(this._comboHostResponseTimeout, "_comboHostResponseTimeout");
            this._comboHostResponseTimeout.Name = "_comboHostResponseTimeout";
            // 
            // _LabelMaxCards
            // 
            resources.ApplyResources(this._LabelMaxCards, "_LabelMaxCards");
            this.helpProvider1.SetHelpKeyword(this._LabelMaxCards, resources.GetString("_LabelMaxCards.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelMaxCards, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelMaxCards.HelpNavigator"))));
            this._LabelMaxCards.Name = "_LabelMaxCards";
            this.helpProvider1.SetShowHelp(this._LabelMaxCards, ((bool)(resources.GetObject("_LabelMaxCards.ShowHelp"))));
            // 
            // _TextBoxMaxTimezones
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxMaxTimezones, resources.GetString("_TextBoxMaxTimezones.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxMaxTimezones, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxMaxTimezones.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxMaxTimezones, "_TextBoxMaxTimezones");
            this._TextBoxMaxTimezones.Name = "_TextBoxMaxTimezones";
            this.helpProvider1.SetShowHelp(this._TextBoxMaxTimezones, ((bool)(resources.GetObject("_TextBoxMaxTimezones.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxMaxTimezones, resources.GetString("_TextBoxMaxTimezones.ToolTip"));
            // 
            // _LabelMaxTimezones
            // 
            resources.ApplyResources(this._LabelMaxTimezones, "_LabelMaxTimezones");
            this.helpProvider1.SetHelpKeyword(this._LabelMaxTimezones, resources.GetString("_LabelMaxTimezones.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelMaxTimezones, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelMaxTimezones.HelpNavigator"))));
            this._LabelMaxTimezones.Name = "_LabelMaxTimezones";
            this.helpProvider1.SetShowHelp(this._LabelMaxTimezones, ((bool)(resources.GetObject("_LabelMaxTimezones.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelMaxTimezones, resources.GetString("_LabelMaxTimezones.ToolTip"));
            // 
            // _LabelAccessLevels
            // 
            resources.ApplyResources(this._LabelAccessLevels, "_LabelAccessLevels");
            this.helpProvider1.SetHelpKeyword(this._LabelAccessLevels, resources.GetString("_LabelAccessLevels.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelAccessLevels, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAccessLevels.HelpNavigator"))));
            this._LabelAccessLevels.Name = "_LabelAccessLevels";
            this.helpProvider1.SetShowHelp(this._LabelAccessLevels, ((bool)(resources.GetObject("_LabelAccessLevels.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelAccessLevels, resources.GetString("_LabelAccessLevels.ToolTip"));
            // 
            // _LabelHostResponseTimeout
            // 
            resources.ApplyResources(this._LabelHostResponseTimeout, "_LabelHostResponseTimeout");
            this.helpProvider1.SetHelpKeyword(this._LabelHostResponseTimeout, resources.GetString("_LabelHostResponseTimeout.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelHostResponseTimeout, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelHostResponseTimeout.HelpNavigator"))));
            this._LabelHostResponseTimeout.Name = "_LabelHostResponseTimeout";
            this.helpProvider1.SetShowHelp(this._LabelHostResponseTimeout, ((bool)(resources.GetObject("_LabelHostResponseTimeout.ShowHelp"))));
            // 
            // _LabelUserLevel
            // 
            resources.ApplyResources(this._LabelUserLevel, "_LabelUserLevel");
            this.helpProvider1.SetHelpKeyword(this._LabelUserLevel, resources.GetString("_LabelUserLevel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelUserLevel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelUserLevel.HelpNavigator"))));
            this._LabelUserLevel.Name = "_LabelUserLevel";
            this.helpProvider1.SetShowHelp(this._LabelUserLevel, ((bool)(resources.GetObject("_LabelUserLevel.ShowHelp"))));
            // 
            // _TabPageAcrFields
            // 
            this._TabPageAcrFields.BackColor = System.Drawing.Color.White;
            this._TabPageAcrFields.Controls.Add(this._GroupBoxDoorElevatorInfo);
            this._TabPageAcrFields.Controls.Add(this._GroupBoxDoorInfo);
            this._TabPageAcrFields.Controls.Add(this._TextBoxAssetGroup);
            this._TabPageAcrFields.Controls.Add(this._LabelAssetGroup);
            this.helpProvider1.SetHelpKeyword(this._TabPageAcrFields, resources.GetString("_TabPageAcrFields.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageAcrFields, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageAcrFields.HelpNavigator"))));
            resources.ApplyResources(this._TabPageAcrFields, "_TabPageAcrFields");
            this._TabPageAcrFields.Name = "_TabPageAcrFields";
            this.helpProvider1.SetShowHelp(this._TabPageAcrFields, ((bool)(resources.GetObject("_TabPageAcrFields.ShowHelp"))));
            // 
            // _GroupBoxDoorElevatorInfo
            // 
            this._GroupBoxDoorElevatorInfo.Controls.Add(this._CheckBoxUseLimit);
            this.helpProvider1.SetHelpKeyword(this._GroupBoxDoorElevatorInfo, resources.GetString("_GroupBoxDoorElevatorInfo.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._GroupBoxDoorElevatorInfo, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_GroupBoxDoorElevatorInfo.HelpNavigator"))));
            resources.ApplyResources(this._GroupBoxDoorElevatorInfo, "_GroupBoxDoorElevatorInfo");
            this._GroupBoxDoorElevatorInfo.Name = "_GroupBoxDoorElevatorInfo";
            this.helpProvider1.SetShowHelp(this._GroupBoxDoorElevatorInfo, ((bool)(resources.GetObject("_GroupBoxDoorElevatorInfo.ShowHelp"))));
            this._GroupBoxDoorElevatorInfo.TabStop = false;
            // 
            // _CheckBoxUseLimit
            // 
            this.helpProvider1.SetHelpKeyword(this._CheckBoxUseLimit, resources.GetString("_CheckBoxUseLimit.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBoxUseLimit, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxUseLimit.HelpNavigator"))));
            resources.ApplyResources(this._CheckBoxUseLimit, "_CheckBoxUseLimit");
            this._CheckBoxUseLimit.Name = "_CheckBoxUseLimit";
            this.helpProvider1.SetShowHelp(this._CheckBoxUseLimit, ((bool)(resources.GetObject("_CheckBoxUseLimit.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBoxUseLimit, resources.GetString("_CheckBoxUseLimit.ToolTip"));
            // 
            // _GroupBoxDoorInfo
            // 
            this._GroupBoxDoorInfo.Controls.Add(this._CheckBoxApbLocation);
            this._GroupBoxDoorInfo.Controls.Add(this._CheckBoxApbTime);
            this.helpProvider1.SetHelpKeyword(this._GroupBoxDoorInfo, resources.GetString("_GroupBoxDoorInfo.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._GroupBoxDoorInfo, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_GroupBoxDoorInfo.HelpNavigator"))));
            resources.ApplyResources(this._GroupBoxDoorInfo, "_GroupBoxDoorInfo");
            this._GroupBoxDoorInfo.Name = "_GroupBoxDoorInfo";
            this.helpProvider1.SetShowHelp(this._GroupBoxDoorInfo, ((bool)(resources.GetObject("_GroupBoxDoorInfo.ShowHelp"))));
            this._GroupBoxDoorInfo.TabStop = false;
            // 
            // _CheckBoxApbLocation
            // 
            this.helpProvider1.SetHelpKeyword(this._CheckBoxApbLocation, resources.GetString("_CheckBoxApbLocation.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBoxApbLocation, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxApbLocation.HelpNavigator"))));
            resources.ApplyResources(this._CheckBoxApbLocation, "_CheckBoxApbLocation");
            this._CheckBoxApbLocation.Name = "_CheckBoxApbLocation";
            this.helpProvider1.SetShowHelp(this._CheckBoxApbLocation, ((bool)(resources.GetObject("_CheckBoxApbLocation.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBoxApbLocation, resources.GetString("_CheckBoxApbLocation.ToolTip"));
            // 
            // _CheckBoxApbTime
            // 
            this.helpProvider1.SetHelpKeyword(this._CheckBoxApbTime, resources.GetString("_CheckBoxApbTime.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBoxApbTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxApbTime.HelpNavigator"))));
            resources.ApplyResources(this._CheckBoxApbTime, "_CheckBoxApbTime");
            this._CheckBoxApbTime.Name = "_CheckBoxApbTime";
            this.helpProvider1.SetShowHelp(this._CheckBoxApbTime, ((bool)(resources.GetObject("_CheckBoxApbTime.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBoxApbTime, resources.GetString("_CheckBoxApbTime.ToolTip"));
            // 
            // _TextBoxAssetGroup
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxAssetGroup, resources.GetString("_TextBoxAssetGroup.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxAssetGroup, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxAssetGroup.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxAssetGroup, "_TextBoxAssetGroup");
            this._TextBoxAssetGroup.Name = "_TextBoxAssetGroup";
            this.helpProvider1.SetShowHelp(this._TextBoxAssetGroup, ((bool)(resources.GetObject("_TextBoxAssetGroup.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxAssetGroup, resources.GetString("_TextBoxAssetGroup.ToolTip"));
            // 
            // _LabelAssetGroup
            // 
            resources.ApplyResources(this._LabelAssetGroup, "_LabelAssetGroup");
            this.helpProvider1.SetHelpKeyword(this._LabelAssetGroup, resources.GetString("_LabelAssetGroup.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelAssetGroup, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAssetGroup.HelpNavigator"))));
            this._LabelAssetGroup.Name = "_LabelAssetGroup";
            this.helpProvider1.SetShowHelp(this._LabelAssetGroup, ((bool)(resources.GetObject("_LabelAssetGroup.ShowHelp"))));
            // 
            // _TabPageRecordValidation
            // 
            this._TabPageRecordValidation.BackColor = System.Drawing.Color.White;
            this._TabPageRecordValidation.Controls.Add(this._ComboBoxUpgradeDate);
            this._TabPageRecordValidation.Controls.Add(this._ComboBoxVacationDate);
            this._TabPageRecordValidation.Controls.Add(this._ComboBoxDeactivationDate);
            this._TabPageRecordValidation.Controls.Add(this._ComboBoxActivationDate);
            this._TabPageRecordValidation.Controls.Add(this._LabelUpgradeDate);
            this._TabPageRecordValidation.Controls.Add(this._LabelDeactivationDate);
            this._TabPageRecordValidation.Controls.Add(this._LabelVacationDate);
            this._TabPageRecordValidation.Controls.Add(this._LabelActivationDate);
            this.helpProvider1.SetHelpKeyword(this._TabPageRecordValidation, resources.GetString("_TabPageRecordValidation.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageRecordValidation, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageRecordValidation.HelpNavigator"))));
            resources.ApplyResources(this._TabPageRecordValidation, "_TabPageRecordValidation");
            this._TabPageRecordValidation.Name = "_TabPageRecordValidation";
            this.helpProvider1.SetShowHelp(this._TabPageRecordValidation, ((bool)(resources.GetObject("_TabPageRecordValidation.ShowHelp"))));
            // 
            // _ComboBoxUpgradeDate
            // 
            this._ComboBoxUpgradeDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxUpgradeDate, resources.GetString("_ComboBoxUpgradeDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxUpgradeDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxUpgradeDate.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxUpgradeDate, "_ComboBoxUpgradeDate");
            this._ComboBoxUpgradeDate.Name = "_ComboBoxUpgradeDate";
            this.helpProvider1.SetShowHelp(this._ComboBoxUpgradeDate, ((bool)(resources.GetObject("_ComboBoxUpgradeDate.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxUpgradeDate, resources.GetString("_ComboBoxUpgradeDate.ToolTip"));
            // 
            // _ComboBoxVacationDate
            // 
            this._ComboBoxVacationDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxVacationDate, resources.GetString("_ComboBoxVacationDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxVacationDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxVacationDate.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxVacationDate, "_ComboBoxVacationDate");
            this._ComboBoxVacationDate.Name = "_ComboBoxVacationDate";
            this.helpProvider1.SetShowHelp(this._ComboBoxVacationDate, ((bool)(resources.GetObject("_ComboBoxVacationDate.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxVacationDate, resources.GetString("_ComboBoxVacationDate.ToolTip"));
            // 
            // _ComboBoxDeactivationDate
            // 
            this._ComboBoxDeactivationDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxDeactivationDate, resources.GetString("_ComboBoxDeactivationDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxDeactivationDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxDeactivationDate.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxDeactivationDate, "_ComboBoxDeactivationDate");
            this._ComboBoxDeactivationDate.Name = "_ComboBoxDeactivationDate";
            this.helpProvider1.SetShowHelp(this._ComboBoxDeactivationDate, ((bool)(resources.GetObject("_ComboBoxDeactivationDate.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxDeactivationDate, resources.GetString("_ComboBoxDeactivationDate.ToolTip"));
            // 
            // _ComboBoxActivationDate
            // 
            this._ComboBoxActivationDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxActivationDate, resources.GetString("_ComboBoxActivationDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxActivationDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxActivationDate.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxActivationDate, "_ComboBoxActivationDate");
            this._ComboBoxActivationDate.Name = "_ComboBoxActivationDate";
            this.helpProvider1.SetShowHelp(this._ComboBoxActivationDate, ((bool)(resources.GetObject("_ComboBoxActivationDate.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxActivationDate, resources.GetString("_ComboBoxActivationDate.ToolTip"));
            // 
            // _LabelUpgradeDate
            // 
            resources.ApplyResources(this._LabelUpgradeDate, "_LabelUpgradeDate");
            this.helpProvider1.SetHelpKeyword(this._LabelUpgradeDate, resources.GetString("_LabelUpgradeDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelUpgradeDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelUpgradeDate.HelpNavigator"))));
            this._LabelUpgradeDate.Name = "_LabelUpgradeDate";
            this.helpProvider1.SetShowHelp(this._LabelUpgradeDate, ((bool)(resources.GetObject("_LabelUpgradeDate.ShowHelp"))));
            // 
            // _LabelDeactivationDate
            // 
            resources.ApplyResources(this._LabelDeactivationDate, "_LabelDeactivationDate");
            this.helpProvider1.SetHelpKeyword(this._LabelDeactivationDate, resources.GetString("_LabelDeactivationDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDeactivationDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDeactivationDate.HelpNavigator"))));
            this._LabelDeactivationDate.Name = "_LabelDeactivationDate";
            this.helpProvider1.SetShowHelp(this._LabelDeactivationDate, ((bool)(resources.GetObject("_LabelDeactivationDate.ShowHelp"))));
            // 
            // _LabelVacationDate
            // 
            resources.ApplyResources(this._LabelVacationDate, "_LabelVacationDate");
            this.helpProvider1.SetHelpKeyword(this._LabelVacationDate, resources.GetString("_LabelVacationDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelVacationDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelVacationDate.HelpNavigator"))));
            this._LabelVacationDate.Name = "_LabelVacationDate";
            this.helpProvider1.SetShowHelp(this._LabelVacationDate, ((bool)(resources.GetObject("_LabelVacationDate.ShowHelp"))));
            // 
            // _LabelActivationDate
            // 
            resources.ApplyResources(this._LabelActivationDate, "_LabelActivationDate");
            this.helpProvider1.SetHelpKeyword(this._LabelActivationDate, resources.GetString("_LabelActivationDate.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelActivationDate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelActivationDate.HelpNavigator"))));
            this._LabelActivationDate.Name = "_LabelActivationDate";
            this.helpProvider1.SetShowHelp(this._LabelActivationDate, ((bool)(resources.GetObject("_LabelActivationDate.ShowHelp"))));
            // 
            // _ComboBoxIssueCode
            // 
            this._ComboBoxIssueCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxIssueCode, resources.GetString("_ComboBoxIssueCode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxIssueCode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxIssueCode.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxIssueCode, "_ComboBoxIssueCode");
            this._ComboBoxIssueCode.Name = "_ComboBoxIssueCode";
            this.helpProvider1.SetShowHelp(this._ComboBoxIssueCode, ((bool)(resources.GetObject("_ComboBoxIssueCode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxIssueCode, resources.GetString("_ComboBoxIssueCode.ToolTip"));
            // 
            // _GroupBoxPinCode
            // 
            this._GroupBoxPinCode.Controls.Add(this._TextBoxDuressPinConstant);
            this._GroupBoxPinCode.Controls.Add(this._ComboBoxDuressPinMode);
            this._GroupBoxPinCode.Controls.Add(this._LabelPinConstant);
            this._GroupBoxPinCode.Controls.Add(this._LabelDuressPinMode);
            this.helpProvider1.SetHelpKeyword(this._GroupBoxPinCode, resources.GetString("_GroupBoxPinCode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._GroupBoxPinCode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_GroupBoxPinCode.HelpNavigator"))));
            resources.ApplyResources(this._GroupBoxPinCode, "_GroupBoxPinCode");
            this._GroupBoxPinCode.Name = "_GroupBoxPinCode";
            this.helpProvider1.SetShowHelp(this._GroupBoxPinCode, ((bool)(resources.GetObject("_GroupBoxPinCode.ShowHelp"))));
            this._GroupBoxPinCode.TabStop = false;
            // 
            // _ComboBoxDuressPinMode
            // 
            this._ComboBoxDuressPinMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxDuressPinMode, resources.GetString("_ComboBoxDuressPinMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxDuressPinMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxDuressPinMode.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxDuressPinMode, "_ComboBoxDuressPinMode");
            this._ComboBoxDuressPinMode.Name = "_ComboBoxDuressPinMode";
            this.helpProvider1.SetShowHelp(this._ComboBoxDuressPinMode, ((bool)(resources.GetObject("_ComboBoxDuressPinMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxDuressPinMode, resources.GetString("_ComboBoxDuressPinMode.ToolTip"));
            this._ComboBoxDuressPinMode.SelectedIndexChanged += new System.EventHandler(this._ComboBoxDuressPinMode_SelectedIndexChanged);
            // 
            // _LabelPinConstant
            // 
            resources.ApplyResources(this._LabelPinConstant, "_LabelPinConstant");
            this.helpProvider1.SetHelpKeyword(this._LabelPinConstant, resources.GetString("_LabelPinConstant.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelPinConstant, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelPinConstant.HelpNavigator"))));
            this._LabelPinConstant.Name = "_LabelPinConstant";
            this.helpProvider1.SetShowHelp(this._LabelPinConstant, ((bool)(resources.GetObject("_LabelPinConstant.ShowHelp"))));
            // 
            // _LabelDuressPinMode
            // 
            resources.ApplyResources(this._LabelDuressPinMode, "_LabelDuressPinMode");
            this.helpProvider1.SetHelpKeyword(this._LabelDuressPinMode, resources.GetString("_LabelDuressPinMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDuressPinMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDuressPinMode.HelpNavigator"))));
            this._LabelDuressPinMode.Name = "_LabelDuressPinMode";
            this.helpProvider1.SetShowHelp(this._LabelDuressPinMode, ((bool)(resources.GetObject("_LabelDuressPinMode.ShowHelp"))));
            // 
            // _LabelPinDigits
            // 
            resources.ApplyResources(this._LabelPinDigits, "_LabelPinDigits");
            this.helpProvider1.SetHelpKeyword(this._LabelPinDigits, resources.GetString("_LabelPinDigits.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelPinDigits, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelPinDigits.HelpNavigator"))));
            this._LabelPinDigits.Name = "_LabelPinDigits";
            this.helpProvider1.SetShowHelp(this._LabelPinDigits, ((bool)(resources.GetObject("_LabelPinDigits.ShowHelp"))));
            // 
            // _ComboBoxCardIDSize
            // 
            this._ComboBoxCardIDSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxCardIDSize, resources.GetString("_ComboBoxCardIDSize.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxCardIDSize, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxCardIDSize.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxCardIDSize, "_ComboBoxCardIDSize");
            this._ComboBoxCardIDSize.Name = "_ComboBoxCardIDSize";
            this.helpProvider1.SetShowHelp(this._ComboBoxCardIDSize, ((bool)(resources.GetObject("_ComboBoxCardIDSize.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxCardIDSize, resources.GetString("_ComboBoxCardIDSize.ToolTip"));
            // 
            // _LabelCardIDSize
            // 
            resources.ApplyResources(this._LabelCardIDSize, "_LabelCardIDSize");
            this.helpProvider1.SetHelpKeyword(this._LabelCardIDSize, resources.GetString("_LabelCardIDSize.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelCardIDSize, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelCardIDSize.HelpNavigator"))));
            this._LabelCardIDSize.Name = "_LabelCardIDSize";
            this.helpProvider1.SetShowHelp(this._LabelCardIDSize, ((bool)(resources.GetObject("_LabelCardIDSize.ShowHelp"))));
            // 
            // _LabelIssueCode
            // 
            resources.ApplyResources(this._LabelIssueCode, "_LabelIssueCode");
            this.helpProvider1.SetHelpKeyword(this._LabelIssueCode, resources.GetString("_LabelIssueCode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelIssueCode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelIssueCode.HelpNavigator"))));
            this._LabelIssueCode.Name = "_LabelIssueCode";
            this.helpProvider1.SetShowHelp(this._LabelIssueCode, ((bool)(resources.GetObject("_LabelIssueCode.ShowHelp"))));
            // 
            // _RangeValidatorAccessLevels
            // 
            this._RangeValidatorAccessLevels.ControlToValidate = this._TextBoxAccessLevels;
            resources.ApplyResources(this._RangeValidatorAccessLevels, "_RangeValidatorAccessLevels");
            this._RangeValidatorAccessLevels.MaximumValue = "32";
            this._RangeValidatorAccessLevels.MinimumValue = "1";
            this._RangeValidatorAccessLevels.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _RequiredFieldValidatorUserLevel
            // 
            this._RequiredFieldValidatorUserLevel.ControlToValidate = this._TextBoxUserLevel;
            resources.ApplyResources(this._RequiredFieldValidatorUserLevel, "_RequiredFieldValidatorUserLevel");
            // 
            // _RequiredFieldValidatorMaxTimezone
            // 
            this._RequiredFieldValidatorMaxTimezone.ControlToValidate = this._TextBoxMaxTimezones;
            resources.ApplyResources(this._RequiredFieldValidatorMaxTimezone, "_RequiredFieldValidatorMaxTimezone");
            // 
            // _RequiredFieldValidatorPinDigits
            // 
            this._RequiredFieldValidatorPinDigits.ControlToValidate = this._TextBoxPinDigits;
            resources.ApplyResources(this._RequiredFieldValidatorPinDigits, "_RequiredFieldValidatorPinDigits");
            // 
            // _RequiredFieldValidatorDuressPin
            // 
            this._RequiredFieldValidatorDuressPin.ControlToValidate = this._TextBoxDuressPinConstant;
            resources.ApplyResources(this._RequiredFieldValidatorDuressPin, "_RequiredFieldValidatorDuressPin");
            // 
            // _RequiredFieldValidatorAssetGroup
            // 
            this._RequiredFieldValidatorAssetGroup.ControlToValidate = this._TextBoxAssetGroup;
            resources.ApplyResources(this._RequiredFieldValidatorAssetGroup, "_RequiredFieldValidatorAssetGroup");
            // 
            // _RangeValidatorAssetGroup
            // 
            this._RangeValidatorAssetGroup.ControlToValidate = this._TextBoxAssetGroup;
            resources.ApplyResources(this._RangeValidatorAssetGroup, "_RangeValidatorAssetGroup");
            this._RangeValidatorAssetGroup.MaximumValue = "65535";
            this._RangeValidatorAssetGroup.MinimumValue = "0";
            this._RangeValidatorAssetGroup.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _RangeValidatorMaxTimezones
            // 
            this._RangeValidatorMaxTimezones.ControlToValidate = this._TextBoxMaxTimezones;
            resources.ApplyResources(this._RangeValidatorMaxTimezones, "_RangeValidatorMaxTimezones");
            this._RangeValidatorMaxTimezones.MaximumValue = "64";
            this._RangeValidatorMaxTimezones.MinimumValue = "0";
            this._RangeValidatorMaxTimezones.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _CustomValidatorMaxCards
            // 
            this._CustomValidatorMaxCards.ControlToValidate = this._TextBoxMaxCards;
            resources.ApplyResources(this._CustomValidatorMaxCards, "_CustomValidatorMaxCards");
            this._CustomValidatorMaxCards.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorMaxCards_Validating);
            // 
            // _LabelEncodedLength
            // 
            resources.ApplyResources(this._LabelEncodedLength, "_LabelEncodedLength");
            this.helpProvider1.SetHelpKeyword(this._LabelEncodedLength, resources.GetString("_LabelEncodedLength.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelEncodedLength, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelEncodedLength.HelpNavigator"))));
            this._LabelEncodedLength.Name = "_LabelEncodedLength";
            this.helpProvider1.SetShowHelp(this._LabelEncodedLength, ((bool)(resources.GetObject("_LabelEncodedLength.ShowHelp"))));
            // 
            // _TextBoxEncodedLength
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxEncodedLength, resources.GetString("_TextBoxEncodedLength.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxEncodedLength, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxEncodedLength.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxEncodedLength, "_TextBoxEncodedLength");
            this._TextBoxEncodedLength.Name = "_TextBoxEncodedLength";
            this.helpProvider1.SetShowHelp(this._TextBoxEncodedLength, ((bool)(resources.GetObject("_TextBoxEncodedLength.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxEncodedLength, resources.GetString("_TextBoxEncodedLength.ToolTip"));
            // 
            // _labelBytes
            // 
            resources.ApplyResources(this._labelBytes, "_labelBytes");
            this._labelBytes.Name = "_labelBytes";
            this.helpProvider1.SetShowHelp(this._labelBytes, ((bool)(resources.GetObject("_labelBytes.ShowHelp"))));
            // 
            // _RangeValidatorEncodedLength
            // 
            this._RangeValidatorEncodedLength.ControlToValidate = this._TextBoxEncodedLength;
            resources.ApplyResources(this._RangeValidatorEncodedLength, "_RangeValidatorEncodedLength");
            this._RangeValidatorEncodedLength.MaximumValue = "32";
            this._RangeValidatorEncodedLength.MinimumValue = "0";
            this._RangeValidatorEncodedLength.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _RequiredFieldValidatorEncodedLength
            // 
            this._RequiredFieldValidatorEncodedLength.ControlToValidate = this._TextBoxEncodedLength;
            resources.ApplyResources(this._RequiredFieldValidatorEncodedLength, "_RequiredFieldValidatorEncodedLength");
            // 
            // _checkBoxUseAccessExceptionList
            // 
            resources.ApplyResources(this._checkBoxUseAccessExceptionList, "_checkBoxUseAccessExceptionList");
            this._checkBoxUseAccessExceptionList.Name = "_checkBoxUseAccessExceptionList";
            this._checkBoxUseAccessExceptionList.UseVisualStyleBackColor = true;
            // 
            // CardDatabaseProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "CardDatabaseProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorMaxCards)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorUserLevels)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorAccessLevels)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorDuressPinConstant)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorPinDigits)).EndInit();
            this._TabPageSpecialFields.ResumeLayout(false);
            this._TabPageSpecialFields.PerformLayout();
            this._TabPageAcrFields.ResumeLayout(false);
            this._TabPageAcrFields.PerformLayout();
            this._GroupBoxDoorElevatorInfo.ResumeLayout(false);
            this._GroupBoxDoorInfo.ResumeLayout(false);
            this._TabPageRecordValidation.ResumeLayout(false);
            this._TabPageRecordValidation.PerformLayout();
            this._GroupBoxPinCode.ResumeLayout(false);
            this._GroupBoxPinCode.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorAccessLevels)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorUserLevel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorMaxTimezone)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorPinDigits)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorDuressPin)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorAssetGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorAssetGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorMaxTimezones)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorMaxCards)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorEncodedLength)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorEncodedLength)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
