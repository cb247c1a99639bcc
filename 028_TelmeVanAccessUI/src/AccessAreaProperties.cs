/*
 * Provides the dialog that edits one AccessArea: LoadControls copies the area's fields into the
 * controls, and GetControls parses them back into the same object. Both are overrides of
 * PropertiesBase, so the base class decides when they run. Occupancy text boxes are checked by
 * required-field, range and custom validators. The multi-occupancy checkbox moves the minimum of
 * the occupancy-max range check between 0 and 2. The two mantrap checkboxes clear each other and
 * are stored together in the area's Flags as 0, 1 or 3. The advanced-UI setting and licensing hide
 * some controls, and PremiSys modes disable others.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.LookupTables;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Licensing;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// This class allows a user to define an AccessArea.
    /// </summary>
    public class AccessAreaProperties : PropertiesBase
    {
        /// <summary>
        /// OneDoorOnly (3) contains the MultipleDoorsToSameArea bit (1), so masking Flags of 3 with
        /// 1 also gives a match; LoadControls relies on the order of its two mantrap assignments to
        /// end with only one box checked.
        /// </summary>
        [Flags]
        private enum MantrapType
        {
            MultipleDoorsToSameArea = 1,
            OneDoorOnly = 3
        }

        #region Constants
        /// <summary>
        /// Written into the occupancy-count box whenever "set occupancy count" is unchecked, so
        /// GetControls still parses a number and the count validators still pass.
        /// </summary>
        private const string DEFAULT_OCC_COUNT = "0";

        /// <summary>
        /// Minimum value strings for the occupancy-max range validator: 2 when multi-occupancy is
        /// checked, 0 otherwise, applied in _CheckBoxMultiOccupancy_CheckedChanged.
        /// </summary>
        private const string RANGE_MIN_OCC_MAX_MULTI = "2";
        private const string RANGE_MIN_OCC_MAX_NON_MULTI = "0";

        private const int MAX_OCCUPANCY = Int32.MaxValue;
        #endregion Constants

        #region Private Members
        /// <summary>
        /// The AccessArea that we are changing and saving.
        /// </summary>
        private AccessArea _AccessArea = null;

        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.TextBox _TextBoxLogDown;
        private System.Windows.Forms.Label _LabelLogDown;
        private System.Windows.Forms.TextBox _TextBoxOccupancyCount;

        private System.Windows.Forms.Label _LabelOccupancyCount;
        private System.Windows.Forms.CheckBox _CheckBoxSetOccupancyCount;
        private System.Windows.Forms.CheckBox _CheckBoxMultiOccupancy;
        private System.Windows.Forms.TextBox _TextBoxOccupancyMax;
        private System.Windows.Forms.TextBox _TextBoxLogUp;
        private System.Windows.Forms.ComboBox _ComboBoxAccessControlMode;

        private System.Windows.Forms.Label _LabelOccupancyMax;
        private System.Windows.Forms.Label _LabelLogUp;

        private RequiredFieldValidator _RequiredFieldValidatorOccupancyMax;
        private RequiredFieldValidator _RequiredFieldValidatorLogUp;
        private RequiredFieldValidator _RequiredFieldValidatorLogDown;
        private RequiredFieldValidator _RequiredFieldValidatorOccupancyCount;
        private RangeValidator _RangeValidatorOccupancyMax;
        private RangeValidator _RangeValidatorLogDown;
        private RangeValidator _RangeValidatorLogUp;
        private RangeValidator _RangeValidatorOccupancyCount;
        private CustomValidator _CustomValidatorOccupancyMax;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private CheckBox _checkBoxMantrapMultipleDoorsSameArea;
        private CheckBox _checkBoxMantrapOneDoorOnly;
        private TelmeVan.Report.GenericReportBuilder.dsImageReport dsImageReport1;
        private CheckBox _chkMusterZone;
        private Label _LabelAccessControlMode;
        #endregion Private Members


        #region Constructors
        /// <summary>
        /// Initializes a new instance of AccessAreaProperties.
        /// </summary>
        /// <param name="accessArea">The AccessArea that the AccessAreaProperties uses to save and retrieve values.</param>
        [System.ComponentModel.Localizable(false)]
        public AccessAreaProperties(AccessArea accessArea)
        {
            // Must run first: it creates helpProvider1 and every control the later lines and
            // handlers touch.
            InitializeComponent();
            // The base field and the typed field refer to the same object, so changes GetControls
            // makes are visible through both.
            this._AccessObject = accessArea;
            this._AccessArea = accessArea;
            // The help file is looked up in a subfolder named after the current UI culture (for
            // example "en-US") under the application's startup folder.
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" +
            Thread.CurrentThread.CurrentUICulture.Name + "\\" + "IDentiHelp.chm";
        }

        /// <summary>
        /// Initializes a new instance of AccessAreaProperties setting if the current instance relates to an existing entity or a new one;
        /// </summary>
        /// <param name="accessArea">The AccessArea that the AccessAreaProperties uses to save and retrieve values.</param>
        /// <param name="isEditMode">Indicates if the current instance relates to an  existing entity held in data store (true) or if relates to a new entity (false).</param>
        [System.ComponentModel.Localizable(false)]
        public AccessAreaProperties(AccessArea accessArea, bool isEditMode)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // Unlike the other constructor, this one also sets IsEditMode; the single-argument
            // constructor leaves it at the base class's value.
            this._AccessObject = accessArea;
            this._AccessArea = accessArea;
            //Handle Help
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" +
            Thread.CurrentThread.CurrentUICulture.Name + "\\" + "IDentiHelp.chm";
            //end handle help

            // Currently existing objects are being edited, so new ID should be disallowed.
            base.IsEditMode = isEditMode;
        }
        #endregion Constructors

        /// <summary>
        /// bool.Parse accepts only "True" or "False" (any case) and throws otherwise. When the
        /// setting is false, the count, log-up and log-down controls are hidden;
        /// _CheckBoxSetOccupancyCount_CheckedChanged checks the same setting so it never shows them
        /// again. The muster checkbox appears only when the EmergencyMuster feature is licensed.
        /// </summary>
        protected override void SetAdvancedUI()
        {
            if (!bool.Parse(AppContext.One.Settings.ShowAdvancedUI))
            {
                _CheckBoxSetOccupancyCount.Visible = false;
                _LabelOccupancyCount.Visible = false;
                _TextBoxOccupancyCount.Visible = false;

                _LabelLogUp.Visible = false;
                _TextBoxLogUp.Visible = false;

                _LabelLogDown.Visible = false;
                _TextBoxLogDown.Visible = false;
            }

            _chkMusterZone.Visible = AppContext.One.IsFeatureEnabled(LicensedFeature.EmergencyMuster);
        }

        #region Methods
        #region PropertiesBase overrides
        /// <summary>
        /// Loads the form's controls with values from access area.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                // Set AccessArea Specific Properties
                _TextBoxName.Text = _AccessArea.Name;
                _TextBoxDescription.Text = _AccessArea.Description;

                // Convert.ToBoolean turns a nonzero value into true.
                _CheckBoxMultiOccupancy.Checked = Convert.ToBoolean(_AccessArea.Multi_Occupancy);
                // Setting Checked to the value it already has raises no CheckedChanged, so the
                // handler is called directly to make sure the range minimum and error message
                // match the loaded value.
                _CheckBoxMultiOccupancy_CheckedChanged(null, null);

                // Load Access Area Mode stuff
                LookupTable.SetLookupTableToCombobox(_ComboBoxAccessControlMode, LookupTable.AccessAreaMode);
                // An AccessAreaMode_ID of -1 means no mode is stored, so the first lookup entry is
                // selected instead.
                if (_AccessArea.AccessAreaMode_ID != -1)
                    _ComboBoxAccessControlMode.SelectedValue = _AccessArea.AccessAreaMode_ID;
                else
                    _ComboBoxAccessControlMode.SelectedIndex = 0;

                //load occ
                _CheckBoxSetOccupancyCount.Checked = Convert.ToBoolean(_AccessArea.OccupancyControl);

                // Runs after the set-count checkbox is assigned, because unchecking that box makes
                // its handler overwrite this text with "0"; assigning the text afterwards keeps
                // the stored value.
                _TextBoxOccupancyCount.Text = _AccessArea.OccupancySet.ToString();
                _TextBoxOccupancyMax.Text = _AccessArea.OccupancyMax.ToString();
                _TextBoxLogUp.Text = _AccessArea.OccupancyUp.ToString();
                _TextBoxLogDown.Text = _AccessArea.OccupancyDown.ToString();

                // get mantrap settings
                _checkBoxMantrapMultipleDoorsSameArea.Checked = (MantrapType.MultipleDoorsToSameArea == (MantrapType)(_AccessArea.Flags & (int)MantrapType.MultipleDoorsToSameArea));
                _checkBoxMantrapOneDoorOnly.Checked = (MantrapType.OneDoorOnly == (MantrapType)(_AccessArea.Flags & (int)MantrapType.OneDoorOnly));

                _chkMusterZone.Checked = _AccessArea.MusterZone;
            }
            catch (IDDataException ex)
            {
                // Data exceptions go to the handler unchanged and are rethrown only when the
                // handler returns true; otherwise loading stops silently with the remaining
                // controls unset.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Any other failure is traced and wrapped in an AccessUIException with the
                // load-failure message before the same handler decides whether to rethrow.
                AccessUIException newEx = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(newEx))
                    throw newEx;
            }
        }

        /// <summary>
        /// Saves the form's controls into access area.
        /// </summary>
        protected override void GetControls()
        {
            // Checkbox states are stored as Int16 1 or 0. Text fields go through Convert.ToInt32,
            // which throws on non-numeric or out-of-range text; that exception is wrapped like the
            // others. For the mantrap, OneDoorOnly takes priority and stores 3, else
            // MultipleDoorsToSameArea stores 1, else 0.
            try
            {
                // Set AccessArea Specific Properties
                _AccessArea.Name = _TextBoxName.Text.Trim();
                _AccessArea.Description = _TextBoxDescription.Text.Trim();

                _AccessArea.Multi_Occupancy = Convert.ToInt16(_CheckBoxMultiOccupancy.Checked);
                // SelectedValue comes from the lookup table bound in LoadControls; Convert.ToInt16
                // throws if it is null or does not fit in 16 bits.
                _AccessArea.AccessAreaMode_ID = Convert.ToInt16(_ComboBoxAccessControlMode.SelectedValue);

                _AccessArea.OccupancyControl = Convert.ToInt16(_CheckBoxSetOccupancyCount.Checked);
                _AccessArea.OccupancySet = Convert.ToInt32(_TextBoxOccupancyCount.Text.Trim());
                _AccessArea.OccupancyMax = Convert.ToInt32(_TextBoxOccupancyMax.Text.Trim());
                _AccessArea.OccupancyUp = Convert.ToInt32(_TextBoxLogUp.Text.Trim());
                _AccessArea.OccupancyDown = Convert.ToInt32(_TextBoxLogDown.Text.Trim());

                _AccessArea.MusterZone = _chkMusterZone.Checked;

                // Save the mantrap setting
                if (_checkBoxMantrapOneDoorOnly.Checked)
                    _AccessArea.Flags = 3;
                else if (_checkBoxMantrapMultipleDoorsSameArea.Checked)
                    _AccessArea.Flags = 1;
                else
                    _AccessArea.Flags = 0;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException newEx = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(newEx))
                    throw newEx;
            }
        }

        /// <summary>
        /// Releases the unmanaged resources used and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only during an explicit Dispose, not from a
            // finalizer, then lets the base class release its own resources.
            if (disposing && components != null)
                components.Dispose();

            base.Dispose(disposing);
        }
        #endregion PropertiesBase overrides
        #endregion Methods

        #region EventHandlers
        /// <summary>
        /// With multi-occupancy checked, an occupancy max of 1 fails (minimum 2); unchecked, 1
        /// passes (minimum 0).
        /// </summary>
        private void _CheckBoxMultiOccupancy_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                if (_CheckBoxMultiOccupancy.Checked)
                {
                    _RangeValidatorOccupancyMax.MinimumValue = RANGE_MIN_OCC_MAX_MULTI;
                    _RangeValidatorOccupancyMax.ErrorMessage = ResConstants.ValidateAccessAreaOccMaxMulti;
                }
                else
                {
                    _RangeValidatorOccupancyMax.MinimumValue = RANGE_MIN_OCC_MAX_NON_MULTI;
                    _RangeValidatorOccupancyMax.ErrorMessage = ResConstants.ValidateAccessAreaOccMaxNonMulti;
                }
                // Revalidates at once so an error shown under the old minimum appears or clears as
                // soon as the box is toggled.
                _RangeValidatorOccupancyMax.Validate();
            }
            catch (Exception ex)
            {
                // Errors here are reported, and the base class's dialog-error handling runs
                // instead of the exception leaving the event.
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        private void _ComboBoxAccessControlMode_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // The cast throws if the combo holds items of another type; the catch below
                // reports that. A null selection leaves the tooltip unchanged.
                IDNameDescriptionLookupTable currentAccessControlMode = (IDNameDescriptionLookupTable)_ComboBoxAccessControlMode.SelectedItem;
                if (currentAccessControlMode != null)
                    _ToolTip.SetToolTip(_ComboBoxAccessControlMode, currentAccessControlMode.Description);
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        #region Occupancy validation

        /// <summary>
        /// Event handler used to togle visibility of the occupancy text box.
        /// </summary>
        /// <param name="sender">Identifies the object raising the event.</param>
        /// <param name="e">Arguments relative to the event.</param>
        private void _CheckBoxSetOccupancyCount_CheckedChanged(object sender, System.EventArgs e)
        {
            // When the advanced UI is off this handler does nothing, so the count controls stay
            // hidden and the text keeps whatever LoadControls put there.
            if (bool.Parse(AppContext.One.Settings.ShowAdvancedUI))
            {
                if (_CheckBoxSetOccupancyCount.Checked)
                {
                    _LabelOccupancyCount.Enabled = true;
                    _LabelOccupancyCount.Visible = true;
                    _TextBoxOccupancyCount.Enabled = true;
                    _TextBoxOccupancyCount.Visible = true;
                }
                else
                {
                    _LabelOccupancyCount.Visible = false;
                    _LabelOccupancyCount.Enabled = false;
                    _TextBoxOccupancyCount.Visible = false;
                    _TextBoxOccupancyCount.Enabled = false;
                    // Hiding the field resets it to "0", so a count typed earlier is not saved
                    // once the option is turned off.
                    _TextBoxOccupancyCount.Text = DEFAULT_OCC_COUNT;
                }
            }
        }

        /// <summary>
        /// Event handler that validates that the specified occupancy count is valid in range for occupancy limit.
        /// </summary>
        /// <param name="sender">Identifies the object raising the event.</param>
        /// <param name="e">Arguments relative to the event.</param>
        private void _CustomValidatorOccupancyMax_Validating(object sender, TelmeVan.CustomValidation.CustomValidator.ValidatingCancelEventArgs e)
        {
            // Starts valid and fails only when a count is being set, both boxes pass their
            // required and range checks, and max is below count. Count 5 with max 3 fails; count 3
            // with max 3 passes. When a required or range check fails, this validator still
            // reports valid and leaves the message to that validator.
            try
            {
                e.Valid = true;
                if (_CheckBoxSetOccupancyCount.Checked)
                {
                    _RequiredFieldValidatorOccupancyCount.Validate();
                    _RequiredFieldValidatorOccupancyMax.Validate();

                    if (_RequiredFieldValidatorOccupancyCount.IsValid &&
                        _RequiredFieldValidatorOccupancyMax.IsValid)
                    {
                        _RangeValidatorOccupancyCount.Validate();
                        _RangeValidatorOccupancyMax.Validate();
                        if (_RangeValidatorOccupancyCount.IsValid &&
                            _RangeValidatorOccupancyMax.IsValid)
                        {
                            // Both range validators have accepted these texts as integers from 0
                            // to 2147483647, so the conversions are in range.
                            int occSetCount = Convert.ToInt32(_TextBoxOccupancyCount.Text);
                            int occMaxCount = Convert.ToInt32(_TextBoxOccupancyMax.Text);

                            if (occMaxCount < occSetCount)
                                e.Valid = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }
        #endregion Occupancy validation

        /// <summary>
        /// In either PremiSys mode the multi-occupancy flag and the log thresholds are locked to
        /// their loaded values. Muster-zone visibility is set again here with the same license test
        /// as SetAdvancedUI.
        /// </summary>
        void AccessAreaProperties_Load(object sender, System.EventArgs e)
        {
            // PremiSys areas must allow multi support and logging to match
            if (AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging)
            {
                _CheckBoxMultiOccupancy.Enabled = false;
                _TextBoxLogDown.Enabled = false;
                _TextBoxLogUp.Enabled = false;
            }

            _chkMusterZone.Visible = AppContext.One.IsFeatureEnabled(LicensedFeature.EmergencyMuster);
        }

        /// <summary>
        /// Only a check clears the other box. Unchecking does nothing, so the two handlers never
        /// loop and both boxes may be unchecked.
        /// </summary>
        private void _checkBoxMantrapOneDoorOnly_CheckedChanged(object sender, EventArgs e)
        {
            if (_checkBoxMantrapOneDoorOnly.Checked)
            {
                _checkBoxMantrapMultipleDoorsSameArea.Checked = false;
            }
        }

        /// <summary>
        /// Mirror of the handler above, so at most one mantrap option is checked at a time.
        /// </summary>
        private void _checkBoxMantrapMultipleDoorsSameArea_CheckedChanged(object sender, EventArgs e)
        {
            if (_checkBoxMantrapMultipleDoorsSameArea.Checked)
            {
                _checkBoxMantrapOneDoorOnly.Checked = false;
            }
        }
        #endregion EventHandlers

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AccessAreaProperties));
            this._TextBoxLogDown = new System.Windows.Forms.TextBox();
            this._LabelLogDown = new System.Windows.Forms.Label();
            this._TextBoxOccupancyCount = new System.Windows.Forms.TextBox();
            this._LabelOccupancyCount = new System.Windows.Forms.Label();
            this._CheckBoxSetOccupancyCount = new System.Windows.Forms.CheckBox();
            this._CheckBoxMultiOccupancy = new System.Windows.Forms.CheckBox();
            this._TextBoxOccupancyMax = new System.Windows.Forms.TextBox();
            this._TextBoxLogUp = new System.Windows.Forms.TextBox();
            this._ComboBoxAccessControlMode = new System.Windows.Forms.ComboBox();
            this._LabelOccupancyMax = new System.Windows.Forms.Label();
            this._LabelLogUp = new System.Windows.Forms.Label();
            this._LabelAccessControlMode = new System.Windows.Forms.Label();
            this._RequiredFieldValidatorOccupancyMax = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorLogUp = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorLogDown = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorOccupancyCount = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RangeValidatorOccupancyMax = new TelmeVan.CustomValidation.RangeValidator();
            this._RangeValidatorLogDown = new TelmeVan.CustomValidation.RangeValidator();
            this._RangeValidatorLogUp = new TelmeVan.CustomValidation.RangeValidator();
            this._RangeValidatorOccupancyCount = new TelmeVan.CustomValidation.RangeValidator();
            this._CustomValidatorOccupancyMax = new TelmeVan.CustomValidation.CustomValidator();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._checkBoxMantrapOneDoorOnly = new System.Windows.Forms.CheckBox();
            this._checkBoxMantrapMultipleDoorsSameArea = new System.Windows.Forms.CheckBox();
            this.dsImageReport1 = new TelmeVan.Report.GenericReportBuilder.dsImageReport();
            this._chkMusterZone = new System.Windows.Forms.CheckBox();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOccupancyMax)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorLogUp)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorLogDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOccupancyCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOccupancyMax)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorLogDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorLogUp)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOccupancyCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorOccupancyMax)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dsImageReport1)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._chkMusterZone);
            this._TabPageMain.Controls.Add(this._checkBoxMantrapMultipleDoorsSameArea);
            this._TabPageMain.Controls.Add(this._checkBoxMantrapOneDoorOnly);
            this._TabPageMain.Controls.Add(this._CheckBoxSetOccupancyCount);
            this._TabPageMain.Controls.Add(this._TextBoxLogDown);
            this._TabPageMain.Controls.Add(this._LabelLogDown);
            this._TabPageMain.Controls.Add(this._TextBoxOccupancyCount);
            this._TabPageMain.Controls.Add(this._LabelOccupancyCount);
            this._TabPageMain.Controls.Add(this._CheckBoxMultiOccupancy);
            this._TabPageMain.Controls.Add(this._TextBoxOccupancyMax);
            this._TabPageMain.Controls.Add(this._TextBoxLogUp);
            this._TabPageMain.Controls.Add(this._ComboBoxAccessControlMode);
            this._TabPageMain.Controls.Add(this._LabelOccupancyMax);
            this._TabPageMain.Controls.Add(this._LabelAccessControlMode);
            this._TabPageMain.Controls.Add(this._LabelLogUp);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelLogUp, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelAccessControlMode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelOccupancyMax, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxAccessControlMode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxLogUp, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxOccupancyMax, 0);
            this._TabPageMain.Controls.SetChildIndex(this._CheckBoxMultiOccupancy, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelOccupancyCount, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxOccupancyCount, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelLogDown, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxLogDown, 0);
            this._TabPageMain.Controls.SetChildIndex(this._CheckBoxSetOccupancyCount, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxMantrapOneDoorOnly, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxMantrapMultipleDoorsSameArea, 0);
            this._TabPageMain.Controls.SetChildIndex(this._chkMusterZone, 0);
            // 
            // _TextBoxDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxDescription, "_TextBoxDescription");
            this.helpProvider1.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            // 
            // _TextBoxName
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxName, "_TextBoxName");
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
            // _TextBoxLogDown
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxLogDown, resources.GetString("_TextBoxLogDown.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxLogDown, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxLogDown.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxLogDown, "_TextBoxLogDown");
            this._TextBoxLogDown.Name = "_TextBoxLogDown";
            this.helpProvider1.SetShowHelp(this._TextBoxLogDown, ((bool)(resources.GetObject("_TextBoxLogDown.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxLogDown, resources.GetString("_TextBoxLogDown.ToolTip"));
            // 
            // _LabelLogDown
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelLogDown, resources.GetString("_LabelLogDown.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelLogDown, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelLogDown.HelpNavigator"))));
            resources.ApplyResources(this._LabelLogDown, "_LabelLogDown");
            this._LabelLogDown.Name = "_LabelLogDown";
            this.helpProvider1.SetShowHelp(this._LabelLogDown, ((bool)(resources.GetObject("_LabelLogDown.ShowHelp"))));
            // 
            // _TextBoxOccupancyCount
            // 
            resources.ApplyResources(this._TextBoxOccupancyCount, "_TextBoxOccupancyCount");
            this.helpProvider1.SetHelpKeyword(this._TextBoxOccupancyCount, resources.GetString("_TextBoxOccupancyCount.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxOccupancyCount, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxOccupancyCount.HelpNavigator"))));
            this._TextBoxOccupancyCount.Name = "_TextBoxOccupancyCount";
            this.helpProvider1.SetShowHelp(this._TextBoxOccupancyCount, ((bool)(resources.GetObject("_TextBoxOccupancyCount.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxOccupancyCount, resources.GetString("_TextBoxOccupancyCount.ToolTip"));
            // 
            // _LabelOccupancyCount
            // 
            resources.ApplyResources(this._LabelOccupancyCount, "_LabelOccupancyCount");
            this.helpProvider1.SetHelpKeyword(this._LabelOccupancyCount, resources.GetString("_LabelOccupancyCount.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelOccupancyCount, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelOccupancyCount.HelpNavigator"))));
            this._LabelOccupancyCount.Name = "_LabelOccupancyCount";
            this.helpProvider1.SetShowHelp(this._LabelOccupancyCount, ((bool)(resources.GetObject("_LabelOccupancyCount.ShowHelp"))));
            // 
            // _CheckBoxSetOccupancyCount
            // 
            this.helpProvider1.SetHelpKeyword(this._CheckBoxSetOccupancyCount, resources.GetString("_CheckBoxSetOccupancyCount.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBoxSetOccupancyCount, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxSetOccupancyCount.HelpNavigator"))));
            resources.ApplyResources(this._CheckBoxSetOccupancyCount, "_CheckBoxSetOccupancyCount");
            this._CheckBoxSetOccupancyCount.Name = "_CheckBoxSetOccupancyCount";
            this.helpProvider1.SetShowHelp(this._CheckBoxSetOccupancyCount, ((bool)(resources.GetObject("_CheckBoxSetOccupancyCount.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBoxSetOccupancyCount, resources.GetString("_CheckBoxSetOccupancyCount.ToolTip"));
            this._CheckBoxSetOccupancyCount.CheckedChanged += new System.EventHandler(this._CheckBoxSetOccupancyCount_CheckedChanged);
            // 
            // _CheckBoxMultiOccupancy
            // 
            this.helpProvider1.SetHelpKeyword(this._CheckBoxMultiOccupancy, resources.GetString("_CheckBoxMultiOccupancy.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBoxMultiOccupancy, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxMultiOccupancy.HelpNavigator"))));
            resources.ApplyResources(this._CheckBoxMultiOccupancy, "_CheckBoxMultiOccupancy");
            this._CheckBoxMultiOccupancy.Name = "_CheckBoxMultiOccupancy";
            this.helpProvider1.SetShowHelp(this._CheckBoxMultiOccupancy, ((bool)(resources.GetObject("_CheckBoxMultiOccupancy.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBoxMultiOccupancy, resources.GetString("_CheckBoxMultiOccupancy.ToolTip"));
            this._CheckBoxMultiOccupancy.CheckedChanged += new System.EventHandler(this._CheckBoxMultiOccupancy_CheckedChanged);
            // 
            // _TextBoxOccupancyMax
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxOccupancyMax, resources.GetString("_TextBoxOccupancyMax.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxOccupancyMax, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxOccupancyMax.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxOccupancyMax, "_TextBoxOccupancyMax");
            this._TextBoxOccupancyMax.Name = "_TextBoxOccupancyMax";
            this.helpProvider1.SetShowHelp(this._TextBoxOccupancyMax, ((bool)(resources.GetObject("_TextBoxOccupancyMax.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxOccupancyMax, resources.GetString("_TextBoxOccupancyMax.ToolTip"));
            // 
            // _TextBoxLogUp
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxLogUp, resources.GetString("_TextBoxLogUp.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxLogUp, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxLogUp.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxLogUp, "_TextBoxLogUp");
            this._TextBoxLogUp.Name = "_TextBoxLogUp";
            this.helpProvider1.SetShowHelp(this._TextBoxLogUp, ((bool)(resources.GetObject("_TextBoxLogUp.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxLogUp, resources.GetString("_TextBoxLogUp.ToolTip"));
            // 
            // _ComboBoxAccessControlMode
            // 
            this._ComboBoxAccessControlMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxAccessControlMode, resources.GetString("_ComboBoxAccessControlMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxAccessControlMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxAccessControlMode.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxAccessControlMode, "_ComboBoxAccessControlMode");
            this._ComboBoxAccessControlMode.Name = "_ComboBoxAccessControlMode";
            this.helpProvider1.SetShowHelp(this._ComboBoxAccessControlMode, ((bool)(resources.GetObject("_ComboBoxAccessControlMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxAccessControlMode, resources.GetString("_ComboBoxAccessControlMode.ToolTip"));
            this._ComboBoxAccessControlMode.SelectedIndexChanged += new System.EventHandler(this._ComboBoxAccessControlMode_SelectedIndexChanged);
            // 
            // _LabelOccupancyMax
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelOccupancyMax, resources.GetString("_LabelOccupancyMax.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelOccupancyMax, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelOccupancyMax.HelpNavigator"))));
            resources.ApplyResources(this._LabelOccupancyMax, "_LabelOccupancyMax");
            this._LabelOccupancyMax.Name = "_LabelOccupancyMax";
            this.helpProvider1.SetShowHelp(this._LabelOccupancyMax, ((bool)(resources.GetObject("_LabelOccupancyMax.ShowHelp"))));
            // 
            // _LabelLogUp
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelLogUp, resources.GetString("_LabelLogUp.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelLogUp, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelLogUp.HelpNavigator"))));
            resources.ApplyResources(this._LabelLogUp, "_LabelLogUp");
            this._LabelLogUp.Name = "_LabelLogUp";
            this.helpProvider1.SetShowHelp(this._LabelLogUp, ((bool)(resources.GetObject("_LabelLogUp.ShowHelp"))));
            // 
            // _LabelAccessControlMode
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelAccessControlMode, resources.GetString("_LabelAccessControlMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelAccessControlMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAccessControlMode.HelpNavigator"))));
            resources.ApplyResources(this._LabelAccessControlMode, "_LabelAccessControlMode");
            this._LabelAccessControlMode.Name = "_LabelAccessControlMode";
            this.helpProvider1.SetShowHelp(this._LabelAccessControlMode, ((bool)(resources.GetObject("_LabelAccessControlMode.ShowHelp"))));
            // 
            // _RequiredFieldValidatorOccupancyMax
            // 
            this._RequiredFieldValidatorOccupancyMax.ControlToValidate = this._TextBoxOccupancyMax;
            resources.ApplyResources(this._RequiredFieldValidatorOccupancyMax, "_RequiredFieldValidatorOccupancyMax");
            // 
            // _RequiredFieldValidatorLogUp
            // 
            this._RequiredFieldValidatorLogUp.ControlToValidate = this._TextBoxLogUp;
            resources.ApplyResources(this._RequiredFieldValidatorLogUp, "_RequiredFieldValidatorLogUp");
            // 
            // _RequiredFieldValidatorLogDown
            // 
            this._RequiredFieldValidatorLogDown.ControlToValidate = this._TextBoxLogDown;
            resources.ApplyResources(this._RequiredFieldValidatorLogDown, "_RequiredFieldValidatorLogDown");
            // 
            // _RequiredFieldValidatorOccupancyCount
            // 
            this._RequiredFieldValidatorOccupancyCount.ControlToValidate = this._TextBoxOccupancyCount;
            resources.ApplyResources(this._RequiredFieldValidatorOccupancyCount, "_RequiredFieldValidatorOccupancyCount");
            // 
            // _RangeValidatorOccupancyMax
            // 
            this._RangeValidatorOccupancyMax.ControlToValidate = this._TextBoxOccupancyMax;
            resources.ApplyResources(this._RangeValidatorOccupancyMax, "_RangeValidatorOccupancyMax");
            this._RangeValidatorOccupancyMax.MaximumValue = "2147483647";
            this._RangeValidatorOccupancyMax.MinimumValue = "0";
            this._RangeValidatorOccupancyMax.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _RangeValidatorLogDown
            // 
            this._RangeValidatorLogDown.ControlToValidate = this._TextBoxLogDown;
            resources.ApplyResources(this._RangeValidatorLogDown, "_RangeValidatorLogDown");
            this._RangeValidatorLogDown.MaximumValue = "2147483647";
            this._RangeValidatorLogDown.MinimumValue = "0";
            this._RangeValidatorLogDown.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _RangeValidatorLogUp
            // 
            this._RangeValidatorLogUp.ControlToValidate = this._TextBoxLogUp;
            resources.ApplyResources(this._RangeValidatorLogUp, "_RangeValidatorLogUp");
            this._RangeValidatorLogUp.MaximumValue = "2147483647";
            this._RangeValidatorLogUp.MinimumValue = "0";
            this._RangeValidatorLogUp.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _RangeValidatorOccupancyCount
            // 
            this._RangeValidatorOccupancyCount.ControlToValidate = this._TextBoxOccupancyCount;
            resources.ApplyResources(this._RangeValidatorOccupancyCount, "_RangeValidatorOccupancyCount");
            this._RangeValidatorOccupancyCount.MaximumValue = "2147483647";
            this._RangeValidatorOccupancyCount.MinimumValue = "0";
            this._RangeValidatorOccupancyCount.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _CustomValidatorOccupancyMax
            // 
            this._CustomValidatorOccupancyMax.ControlToValidate = this._TextBoxOccupancyMax;
            resources.ApplyResources(this._CustomValidatorOccupancyMax, "_CustomValidatorOccupancyMax");
            this._CustomValidatorOccupancyMax.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorOccupancyMax_Validating);
            // 
            // _checkBoxMantrapOneDoorOnly
            // 
            resources.ApplyResources(this._checkBoxMantrapOneDoorOnly, "_checkBoxMantrapOneDoorOnly");
            this._checkBoxMantrapOneDoorOnly.Name = "_checkBoxMantrapOneDoorOnly";
            this.helpProvider1.SetShowHelp(this._checkBoxMantrapOneDoorOnly, ((bool)(resources.GetObject("_checkBoxMantrapOneDoorOnly.ShowHelp"))));
            this._ToolTip.SetToolTip(this._checkBoxMantrapOneDoorOnly, resources.GetString("_checkBoxMantrapOneDoorOnly.ToolTip"));
            this._checkBoxMantrapOneDoorOnly.UseVisualStyleBackColor = true;
            this._checkBoxMantrapOneDoorOnly.CheckedChanged += new System.EventHandler(this._checkBoxMantrapOneDoorOnly_CheckedChanged);
            // 
            // _checkBoxMantrapMultipleDoorsSameArea
            // 
            resources.ApplyResources(this._checkBoxMantrapMultipleDoorsSameArea, "_checkBoxMantrapMultipleDoorsSameArea");
            this._checkBoxMantrapMultipleDoorsSameArea.Name = "_checkBoxMantrapMultipleDoorsSameArea";
            this.helpProvider1.SetShowHelp(this._checkBoxMantrapMultipleDoorsSameArea, ((bool)(resources.GetObject("_checkBoxMantrapMultipleDoorsSameArea.ShowHelp"))));
            this._ToolTip.SetToolTip(this._checkBoxMantrapMultipleDoorsSameArea, resources.GetString("_checkBoxMantrapMultipleDoorsSameArea.ToolTip"));
            this._checkBoxMantrapMultipleDoorsSameArea.UseVisualStyleBackColor = true;
            this._checkBoxMantrapMultipleDoorsSameArea.CheckedChanged += new System.EventHandler(this._checkBoxMantrapMultipleDoorsSameArea_CheckedChanged);
            // 
            // dsImageReport1
            // 
            this.dsImageReport1.DataSetName = "dsImageReport";
            this.dsImageReport1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // _chkMusterZone
            // 
            resources.ApplyResources(this._chkMusterZone, "_chkMusterZone");
            this._chkMusterZone.Name = "_chkMusterZone";
            this._chkMusterZone.UseVisualStyleBackColor = true;
            // 
            // AccessAreaProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "AccessAreaProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this.Load += new System.EventHandler(this.AccessAreaProperties_Load);
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOccupancyMax)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorLogUp)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorLogDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOccupancyCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOccupancyMax)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorLogDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorLogUp)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOccupancyCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorOccupancyMax)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dsImageReport1)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion Windows Form Designer generated code

    }
}
