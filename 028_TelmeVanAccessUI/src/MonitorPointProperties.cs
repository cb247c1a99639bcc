/*
 * Provides a properties dialog, built on PropertiesBase, for viewing and editing one MonitorPoint.
 * The load overrides copy the object's name, description, mode, log function, delays and input
 * into the controls, and GetControls writes the trimmed and converted control values back onto the
 * same object. Choosing a mode shows or hides the two delay fields, and choosing Standard forces
 * both to zero. Validators limit each delay to an integer from 0 to 32767, require both delays,
 * and reject a missing input. Failures go to AppContext.One.ExHandler and are rethrown only when
 * Handle returns true.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.AccessSystem.Classes;
using TelmeVan.BusinessObject;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;
using TelmeVan.WcfClient.DataAccess;

namespace TelmeVan.AccessUI
{
    public class MonitorPointProperties : PropertiesBase
    {
        /// <summary>
        /// Text written into both delay boxes in Standard mode, so the hidden boxes still pass the
        /// required and 0–32767 range validators and still parse in GetControls.
        /// </summary>
        private const string DEFAULT_DELAY_SECONDS = "0";
        /// <summary>
        /// Holds the same instance as _AccessObject, so GetControls changes the caller's object
        /// directly rather than a copy.
        /// </summary>
        private MonitorPoint _MonitorPoint;
        private System.ComponentModel.IContainer components;
        private RangeValidator _RangeValidatorEntryDelay;
        private RangeValidator _RangeValidatorExitDelay;
        private Label _LabelLogFunction;
        private ComboBox _ComboBoxLogFunction;
        private TextBox _TextBoxEntryDelay;
        private ComboBox _ComboBoxMonitorPointMode;
        private Label _LabelInput;
        private ComboBox _ComboBoxInput;
        private TextBox _TextBoxExitDelay;
        private Label _LabelExitDelay;
        private Label _LabelEntryDelay;
        private Label _LabelMonitorPointMode;
        private RequiredFieldValidator _RequiredFieldValidatorEntryDelay;
        private RequiredFieldValidator _RequiredFieldValidatorExitDelay;
        private Label _LabelEntryDelaySeconds;
        private Label _LabelExitDelaySeconds;
        private HelpProvider helpProvider1;
        private CustomValidator _CustomValidatorInput;

        [Localizable(false)]
        public MonitorPointProperties(MonitorPoint monitorPoint)
        {
            InitializeComponent();

            _AccessObject = monitorPoint;
            _MonitorPoint = monitorPoint;
            // The help file is looked up under a folder named for the UI culture. For example,
            // culture "en-US" gives StartupPath\en-US\IDentiHelp.chm.
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
        }

        [Localizable(false)]
        public MonitorPointProperties(MonitorPoint monitorPoint, bool isEditMode)
        {
            InitializeComponent();

            _AccessObject = monitorPoint;
            _MonitorPoint = monitorPoint;
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
            // Does the same setup as the one-argument constructor and also sets the base class's
            // IsEditMode.
            IsEditMode = isEditMode;
        }

        [Localizable(false)]
        protected override void LoadControls()
        {
            try
            {
                _TextBoxName.Text = _MonitorPoint.Name;
                _TextBoxDescription.Text = _MonitorPoint.Description;
                IDNameDescriptionLookupTable[] monitorPointModeTable = LookupTable.MonitorPointMode;
                // In these two product modes, the entries with ID 1 and 2 are removed from the
                // mode list before it is bound.
                if (AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging)
                {
                    monitorPointModeTable =
                        LookupTable.MonitorPointMode.Where(a => a.ID != 2 &&
                                                            a.ID != 1).ToArray();
                }
                LookupTable.SetLookupTableToCombobox(_ComboBoxMonitorPointMode, monitorPointModeTable);
                // Changing the selection here can raise SelectedIndexChanged, which rewrites the
                // delay boxes. The two lines below then put back the stored delays, so the boxes
                // end up showing the object's own values.
                _ComboBoxMonitorPointMode.SelectedValue = _MonitorPoint.MonitorPointMode;

                LookupTable.SetLookupTableToCombobox(_ComboBoxLogFunction, LookupTable.LogFunctionCode);
                _ComboBoxLogFunction.SelectedValue = _MonitorPoint.LogFunction;
                _TextBoxEntryDelay.Text = _MonitorPoint.EntryDelay.ToString();
                _TextBoxExitDelay.Text = _MonitorPoint.ExitDelay.ToString();
            }
            catch (IDDataException exc)
            {
                // A data exception goes straight to the handler and is rethrown only when Handle
                // returns true. Otherwise loading stops quietly and the remaining controls keep
                // their defaults.
                if (AppContext.One.ExHandler.Handle(exc))
                    throw;
            }
            catch (Exception exc)
            {
                exc.WriteToTrace();
                // Any other failure is traced and then wrapped with the load-failure message
                // before it is handled.
                AccessUIException uEx = new AccessUIException(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertyLoad, exc);
                if (AppContext.One.ExHandler.Handle(uEx))
                    throw uEx;
            }
        }

        protected override void LoadFilterableControls()
        {
            try
            {
                DataSet ds = Lookup.GetAvailablePoints(_MonitorPoint.SCP_ID, 0, _MonitorPoint.Input_ID);
                // Filters the first returned table by the user's permissions on Input rows, keyed
                // by the Input_ID column. The combo is bound to that view.
                DataView dv = Security.SecurityPermissionHelper.CreateFilteredView(ds.Tables[0], "Input_ID", typeof(Input).ToString());
                _ComboBoxInput.DisplayMember = "Name";
                _ComboBoxInput.ValueMember = "Input_ID";
                _ComboBoxInput.DataSource = dv;
                if (_ComboBoxInput.Items.Count > 0)
                {
                    // Selects the row whose Input_ID equals the object's input. The loop does not
                    // stop at a match, so with duplicate IDs the last one wins. With no match,
                    // whatever selection the binding made is kept.
                    foreach (DataRowView row in _ComboBoxInput.Items)
                    {
                        if (Convert.ToInt16(row["Input_ID"]) == _MonitorPoint.Input_ID)
                        {
                            _ComboBoxInput.SelectedItem = row;
                        }
                    }
                }
            }
            catch (IDDataException exc)
            {
                if (AppContext.One.ExHandler.Handle(exc))
                    throw;
            }
            catch (Exception exc)
            {
                exc.WriteToTrace();
                AccessUIException uEx = new AccessUIException(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertyLoad, exc);
                if (AppContext.One.ExHandler.Handle(uEx))
                    throw uEx;
            }
        }

        protected override void GetControls()
        {
            try
            {
                _MonitorPoint.Name = _TextBoxName.Text.Trim();
                _MonitorPoint.Description = _TextBoxDescription.Text.Trim();
                // No selection is stored as -1, the same value the input validator treats as
                // invalid.
                if (_ComboBoxInput.SelectedIndex != -1)
                {
                    DataRowView rv = (DataRowView)_ComboBoxInput.SelectedItem;
                    _MonitorPoint.Input_ID = Convert.ToInt16(rv["Input_ID"]);
                }
                else
                {
                    _MonitorPoint.Input_ID = -1;
                }
                _MonitorPoint.MonitorPointMode = Convert.ToInt16(_ComboBoxMonitorPointMode.SelectedValue);
                _MonitorPoint.LogFunction = Convert.ToInt16(_ComboBoxLogFunction.SelectedValue);
                // Convert.ToInt16 throws on non-numeric text or on values beyond 32767, such as
                // "40000". The range validators keep the text within 0–32767 so that it fits a
                // short. If a throw does happen, the catch below reports it as a save failure.
                _MonitorPoint.EntryDelay = Convert.ToInt16(_TextBoxEntryDelay.Text.Trim());
                _MonitorPoint.ExitDelay = Convert.ToInt16(_TextBoxExitDelay.Text.Trim());
            }
            catch (Exception exc)
            {
                exc.WriteToTrace();
                AccessUIException uEx = new AccessUIException(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertySave, exc);
                if (AppContext.One.ExHandler.Handle(uEx))
                    throw uEx;
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Releases the designer container only on an explicit dispose, then lets the base
            // class dispose its own controls.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// For any mode other than Standard, this reloads both delays from the stored object,
        /// discarding typed text, and shows the delay controls. For Standard it writes "0" and
        /// hides them. For example, switching from Standard back to another mode restores the saved
        /// delays rather than 0.
        /// </summary>
        private void _ComboBoxMonitorPointMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                TelmeVan.Access.Common.MonitorPointMode selectedMode = (TelmeVan.Access.Common.MonitorPointMode)Convert.ToInt16(_ComboBoxMonitorPointMode.SelectedValue);
                if (selectedMode != TelmeVan.Access.Common.MonitorPointMode.Standard)
                {
                    _TextBoxExitDelay.Text = _MonitorPoint.ExitDelay.ToString();
                    _TextBoxEntryDelay.Text = _MonitorPoint.EntryDelay.ToString();
                    _LabelEntryDelay.Visible = true;
                    _LabelExitDelay.Visible = true;
                    _TextBoxExitDelay.Visible = true;
                    _TextBoxEntryDelay.Visible = true;
                    _LabelEntryDelaySeconds.Visible = true;
                    _LabelExitDelaySeconds.Visible = true;
                }
                else
                {
                    _TextBoxExitDelay.Text = DEFAULT_DELAY_SECONDS;
                    _TextBoxEntryDelay.Text = DEFAULT_DELAY_SECONDS;
                    _LabelEntryDelay.Visible = false;
                    _LabelExitDelay.Visible = false;
                    _TextBoxExitDelay.Visible = false;
                    _TextBoxEntryDelay.Visible = false;
                    _LabelEntryDelaySeconds.Visible = false;
                    _LabelExitDelaySeconds.Visible = false;
                }
            }
            catch (Exception exc)
            {
                // Errors are reported and the dialog's error handling runs. Nothing is rethrown,
                // so the control visibility may be left half updated.
                AppContext.One.ExHandler.Handle(exc);
                HandlePropertiesDialogError();
            }
        }

        private void _CustomValidatorInput_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // Stays -1 unless a row is selected, so both "nothing selected" and a row whose
                // Input_ID is -1 make the field invalid.
                short inputAddress = -1;
                if (_ComboBoxInput.SelectedIndex != -1)
                {
                    DataRowView rv = (DataRowView)_ComboBoxInput.SelectedItem;
                    inputAddress = Convert.ToInt16(rv["Input_ID"]);

                }
                e.Valid = true;
                if (inputAddress == -1)
                {
                    // User failed to select a valid input
                    e.Valid = false;
                }
            }
            catch (Exception exc)
            {
                AppContext.One.ExHandler.Handle(exc);
                // A failure during this check leaves e.Valid at whatever value it had reached,
                // then defers to the dialog's validation error handling.
                HandleValidationDialogError();
            }
        }

        /// <summary>
        /// Builds the controls, adds them to the inherited main tab page, and loads text, layout
        /// and help keywords from resources. It binds the range and required validators to both
        /// delay boxes, binds the custom validator to the input combo, and hooks the mode combo's
        /// SelectedIndexChanged handler.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonitorPointProperties));
            this._RangeValidatorEntryDelay = new TelmeVan.CustomValidation.RangeValidator();
            this._TextBoxEntryDelay = new System.Windows.Forms.TextBox();
            this._RangeValidatorExitDelay = new TelmeVan.CustomValidation.RangeValidator();
            this._TextBoxExitDelay = new System.Windows.Forms.TextBox();
            this._CustomValidatorInput = new TelmeVan.CustomValidation.CustomValidator();
            this._ComboBoxInput = new System.Windows.Forms.ComboBox();
            this._LabelLogFunction = new System.Windows.Forms.Label();
            this._ComboBoxLogFunction = new System.Windows.Forms.ComboBox();
            this._ComboBoxMonitorPointMode = new System.Windows.Forms.ComboBox();
            this._LabelInput = new System.Windows.Forms.Label();
            this._LabelExitDelay = new System.Windows.Forms.Label();
            this._LabelEntryDelay = new System.Windows.Forms.Label();
            this._LabelMonitorPointMode = new System.Windows.Forms.Label();
            this._RequiredFieldValidatorEntryDelay = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorExitDelay = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._LabelEntryDelaySeconds = new System.Windows.Forms.Label();
            this._LabelExitDelaySeconds = new System.Windows.Forms.Label();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorEntryDelay)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorExitDelay)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorInput)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorEntryDelay)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorExitDelay)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._LabelExitDelaySeconds);
            this._TabPageMain.Controls.Add(this._LabelEntryDelaySeconds);
            this._TabPageMain.Controls.Add(this._LabelLogFunction);
            this._TabPageMain.Controls.Add(this._ComboBoxLogFunction);
            this._TabPageMain.Controls.Add(this._TextBoxEntryDelay);
            this._TabPageMain.Controls.Add(this._ComboBoxMonitorPointMode);
            this._TabPageMain.Controls.Add(this._LabelInput);
            this._TabPageMain.Controls.Add(this._ComboBoxInput);
            this._TabPageMain.Controls.Add(this._TextBoxExitDelay);
            this._TabPageMain.Controls.Add(this._LabelExitDelay);
            this._TabPageMain.Controls.Add(this._LabelEntryDelay);
            this._TabPageMain.Controls.Add(this._LabelMonitorPointMode);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelMonitorPointMode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelEntryDelay, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelExitDelay, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxExitDelay, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxInput, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelInput, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxMonitorPointMode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxEntryDelay, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxLogFunction, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelLogFunction, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelEntryDelaySeconds, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelExitDelaySeconds, 0);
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
            // 
            // _ButtonOK
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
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
            // _RangeValidatorEntryDelay
            // 
            this._RangeValidatorEntryDelay.ControlToValidate = this._TextBoxEntryDelay;
            resources.ApplyResources(this._RangeValidatorEntryDelay, "_RangeValidatorEntryDelay");
            this._RangeValidatorEntryDelay.MaximumValue = "32767";
            this._RangeValidatorEntryDelay.MinimumValue = "0";
            this._RangeValidatorEntryDelay.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _TextBoxEntryDelay
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxEntryDelay, resources.GetString("_TextBoxEntryDelay.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxEntryDelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxEntryDelay.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxEntryDelay, "_TextBoxEntryDelay");
            this._TextBoxEntryDelay.Name = "_TextBoxEntryDelay";
            this.helpProvider1.SetShowHelp(this._TextBoxEntryDelay, ((bool)(resources.GetObject("_TextBoxEntryDelay.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxEntryDelay, resources.GetString("_TextBoxEntryDelay.ToolTip"));
            // 
            // _RangeValidatorExitDelay
            // 
            this._RangeValidatorExitDelay.ControlToValidate = this._TextBoxExitDelay;
            resources.ApplyResources(this._RangeValidatorExitDelay, "_RangeValidatorExitDelay");
            this._RangeValidatorExitDelay.MaximumValue = "32767";
            this._RangeValidatorExitDelay.MinimumValue = "0";
            this._RangeValidatorExitDelay.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _TextBoxExitDelay
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxExitDelay, resources.GetString("_TextBoxExitDelay.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxExitDelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxExitDelay.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxExitDelay, "_TextBoxExitDelay");
            this._TextBoxExitDelay.Name = "_TextBoxExitDelay";
            this.helpProvider1.SetShowHelp(this._TextBoxExitDelay, ((bool)(resources.GetObject("_TextBoxExitDelay.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxExitDelay, resources.GetString("_TextBoxExitDelay.ToolTip"));
            // 
            // _CustomValidatorInput
            // 
            this._CustomValidatorInput.ControlToValidate = this._ComboBoxInput;
            resources.ApplyResources(this._CustomValidatorInput, "_CustomValidatorInput");
            this._CustomValidatorInput.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorInput_Validating);
            // 
            // _ComboBoxInput
            // 
            this._ComboBoxInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxInput, resources.GetString("_ComboBoxInput.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxInput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxInput.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxInput, "_ComboBoxInput");
            this._ComboBoxInput.Name = "_ComboBoxInput";
            this.helpProvider1.SetShowHelp(this._ComboBoxInput, ((bool)(resources.GetObject("_ComboBoxInput.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxInput, resources.GetString("_ComboBoxInput.ToolTip"));
            // 
            // _LabelLogFunction
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelLogFunction, resources.GetString("_LabelLogFunction.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelLogFunction, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelLogFunction.HelpNavigator"))));
            resources.ApplyResources(this._LabelLogFunction, "_LabelLogFunction");
            this._LabelLogFunction.Name = "_LabelLogFunction";
            this.helpProvider1.SetShowHelp(this._LabelLogFunction, ((bool)(resources.GetObject("_LabelLogFunction.ShowHelp"))));
            // 
            // _ComboBoxLogFunction
            // 
            this._ComboBoxLogFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxLogFunction, resources.GetString("_ComboBoxLogFunction.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxLogFunction, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxLogFunction.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxLogFunction, "_ComboBoxLogFunction");
            this._ComboBoxLogFunction.Name = "_ComboBoxLogFunction";
            this.helpProvider1.SetShowHelp(this._ComboBoxLogFunction, ((bool)(resources.GetObject("_ComboBoxLogFunction.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxLogFunction, resources.GetString("_ComboBoxLogFunction.ToolTip"));
            // 
            // _ComboBoxMonitorPointMode
            // 
            this._ComboBoxMonitorPointMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxMonitorPointMode, resources.GetString("_ComboBoxMonitorPointMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxMonitorPointMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxMonitorPointMode.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxMonitorPointMode, "_ComboBoxMonitorPointMode");
            this._ComboBoxMonitorPointMode.Name = "_ComboBoxMonitorPointMode";
            this.helpProvider1.SetShowHelp(this._ComboBoxMonitorPointMode, ((bool)(resources.GetObject("_ComboBoxMonitorPointMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxMonitorPointMode, resources.GetString("_ComboBoxMonitorPointMode.ToolTip"));
            this._ComboBoxMonitorPointMode.SelectedIndexChanged += new System.EventHandler(this._ComboBoxMonitorPointMode_SelectedIndexChanged);
            // 
            // _LabelInput
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelInput, resources.GetString("_LabelInput.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelInput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInput.HelpNavigator"))));
            resources.ApplyResources(this._LabelInput, "_LabelInput");
            this._LabelInput.Name = "_LabelInput";
            this.helpProvider1.SetShowHelp(this._LabelInput, ((bool)(resources.GetObject("_LabelInput.ShowHelp"))));
            // 
            // _LabelExitDelay
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelExitDelay, resources.GetString("_LabelExitDelay.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelExitDelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelExitDelay.HelpNavigator"))));
            resources.ApplyResources(this._LabelExitDelay, "_LabelExitDelay");
            this._LabelExitDelay.Name = "_LabelExitDelay";
            this.helpProvider1.SetShowHelp(this._LabelExitDelay, ((bool)(resources.GetObject("_LabelExitDelay.ShowHelp"))));
            // 
            // _LabelEntryDelay
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelEntryDelay, resources.GetString("_LabelEntryDelay.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelEntryDelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelEntryDelay.HelpNavigator"))));
            resources.ApplyResources(this._LabelEntryDelay, "_LabelEntryDelay");
            this._LabelEntryDelay.Name = "_LabelEntryDelay";
            this.helpProvider1.SetShowHelp(this._LabelEntryDelay, ((bool)(resources.GetObject("_LabelEntryDelay.ShowHelp"))));
            // 
            // _LabelMonitorPointMode
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelMonitorPointMode, resources.GetString("_LabelMonitorPointMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelMonitorPointMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelMonitorPointMode.HelpNavigator"))));
            resources.ApplyResources(this._LabelMonitorPointMode, "_LabelMonitorPointMode");
            this._LabelMonitorPointMode.Name = "_LabelMonitorPointMode";
            this.helpProvider1.SetShowHelp(this._LabelMonitorPointMode, ((bool)(resources.GetObject("_LabelMonitorPointMode.ShowHelp"))));
            // 
            // _RequiredFieldValidatorEntryDelay
            // 
            this._RequiredFieldValidatorEntryDelay.ControlToValidate = this._TextBoxEntryDelay;
            resources.ApplyResources(this._RequiredFieldValidatorEntryDelay, "_RequiredFieldValidatorEntryDelay");
            // 
            // _RequiredFieldValidatorExitDelay
            // 
            this._RequiredFieldValidatorExitDelay.ControlToValidate = this._TextBoxExitDelay;
            resources.ApplyResources(this._RequiredFieldValidatorExitDelay, "_RequiredFieldValidatorExitDelay");
            // 
            // _LabelEntryDelaySeconds
            // 
            resources.ApplyResources(this._LabelEntryDelaySeconds, "_LabelEntryDelaySeconds");
            this.helpProvider1.SetHelpKeyword(this._LabelEntryDelaySeconds, resources.GetString("_LabelEntryDelaySeconds.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelEntryDelaySeconds, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelEntryDelaySeconds.HelpNavigator"))));
            this._LabelEntryDelaySeconds.Name = "_LabelEntryDelaySeconds";
            this.helpProvider1.SetShowHelp(this._LabelEntryDelaySeconds, ((bool)(resources.GetObject("_LabelEntryDelaySeconds.ShowHelp"))));
            // 
            // _LabelExitDelaySeconds
            // 
            resources.ApplyResources(this._LabelExitDelaySeconds, "_LabelExitDelaySeconds");
            this.helpProvider1.SetHelpKeyword(this._LabelExitDelaySeconds, resources.GetString("_LabelExitDelaySeconds.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelExitDelaySeconds, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelExitDelaySeconds.HelpNavigator"))));
            this._LabelExitDelaySeconds.Name = "_LabelExitDelaySeconds";
            this.helpProvider1.SetShowHelp(this._LabelExitDelaySeconds, ((bool)(resources.GetObject("_LabelExitDelaySeconds.ShowHelp"))));
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "MonitorPointProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorEntryDelay)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorExitDelay)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorInput)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorEntryDelay)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorExitDelay)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
