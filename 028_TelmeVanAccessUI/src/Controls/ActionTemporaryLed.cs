/*
 * Collects the parameters for a temporary LED command: on and off colors from the LED color lookup
 * table, on and off durations in ticks, a repeat count and a beep count. InitializeControl must
 * run before any color can be chosen, since it fills both color combo boxes. ValidateValues runs
 * the required-field, range and custom validators attached to the four masked text boxes. The
 * read-only properties then parse those boxes and the combo selections into shorts for the caller.
 * Both custom validators apply one rule: on and off ticks may not both be zero.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using TelmeVan.Access;
using TelmeVan.LookupTables;
using TelmeVan.CustomValidation;

namespace TelmeVan.AccessUI.Controls
{
    /// <summary>
    /// Temporary LED activation user control
    /// </summary>
    public class ActionTemporaryLed : TelmeVan.AccessUI.Controls.ActionControlBase
    {
        private System.ComponentModel.IContainer components;
        private ComboBox _ComboBoxColorOff;
        private ComboBox _ComboBoxColorOn;
        private Label _LabelBeeps;
        private Label _LabelRepeat;
        private Label _LabelNumberTicksOff;
        private Label _LabelNumberTicksOn;
        private Label _LabelColorOffCode;
        private Label _LabelColorOnCode;
        private CustomValidator _CustomValidatorTicksOff;
        private RangeValidator _RangeValidatorBeep;
        private RequiredFieldValidator _RequiredFieldValidatorBeepCount;
        private RangeValidator _RangeValidatorTicksOn;
        private RangeValidator _RangeValidatorTicksOff;
        private RangeValidator _RangeValidatorRepeat;
        private RequiredFieldValidator _RequiredFieldValidatorRepeatCount;
        private RequiredFieldValidator _RequiredFieldValidatorNumberTicksOff;
        private RequiredFieldValidator _RequiredFieldValidatorNumberTicksOn;
        private CustomValidator _CustomValidatorTicksOn;
        /// <summary>
        /// These are the text sources for OnTime, OffTime, BeepCount and Repeat; each is checked by
        /// a required-field and a range validator, and the two tick boxes also by a custom
        /// validator.
        /// </summary>
        private MaskedTextBox _MaskedTextBoxBeepCount;
        private MaskedTextBox _MaskedTextBoxTicksOff;
        private MaskedTextBox _MaskedTextBoxRepeatCount;
        private MaskedTextBox _MaskedTextBoxTicksOn;

        #region Construction/destruction
        /// <summary>
        /// Initialize new ActionTemporaryLed
        /// </summary>
        public ActionTemporaryLed()
        {
            InitializeComponent();
        }

        #endregion

        #region Public properties
        /// <summary>
        /// Time of LED Off state
        /// </summary>
        public short OffTime
        {
            // Convert.ToInt16 throws FormatException on empty or non-numeric text, so this and the
            // other text-box getters are reliable only after ValidateValues has returned true.
            get
            {
                return Convert.ToInt16(_MaskedTextBoxTicksOff.Text);
            }
        }
        /// <summary>
        /// Time of LED On state
        /// </summary>
        public short OnTime
        {
            get
            {
                return Convert.ToInt16(_MaskedTextBoxTicksOn.Text);
            }
        }
        /// <summary>
        /// Time of Host's buzzer On state
        /// </summary>
        public short BeepCount
        {
            get
            {
                return Convert.ToInt16(_MaskedTextBoxBeepCount.Text);
                
            }
        }
        /// <summary>
        /// Number of alternating LED states
        /// </summary>
        public short Repeat
        {
            get
            {
                return Convert.ToInt16(_MaskedTextBoxRepeatCount.Text);
            }
        }
        /// <summary>
        /// On state LED color
        /// </summary>
        public short OnColor
        {
            // Reads the lookup value of the selected color; with no selection SelectedValue is
            // null and Convert.ToInt16 yields 0.
            get
            {
                return Convert.ToInt16(_ComboBoxColorOn.SelectedValue);
            }
        }
        /// <summary>
        /// Off state LED color
        /// </summary>
        public short OffColor
        {
            get
            {
                return Convert.ToInt16(_ComboBoxColorOff.SelectedValue);
            }
        }
        #endregion

        #region Public member functions
        /// <summary>
        /// Called to initialize the action control.
        /// </summary>
        public override void InitializeControl()
        {
            // Both combos are bound to the same LedColor table, so on and off colors come from one
            // list of codes.
            LookupTable.SetLookupTableToCombobox(_ComboBoxColorOn, LookupTable.LedColor);
            LookupTable.SetLookupTableToCombobox(_ComboBoxColorOff, LookupTable.LedColor);
        }
        /// <summary>
        /// Validate current control values
        /// </summary>
        /// <returns>true if values are valid, false otherwise</returns>
        public override bool ValidateValues()
        {
            // Every validator's Validate is called before any IsValid is read, so all of them run
            // even when an earlier one fails. The limits set at construction are ticks on and off
            // 0 to 255, repeat 1 to 255 and beeps 0 to 15; the custom pair then also rejects on=0
            // with off=0.
            bool allValid = true;

            _RequiredFieldValidatorNumberTicksOn.Validate();
            _RequiredFieldValidatorNumberTicksOff.Validate();
            _RequiredFieldValidatorBeepCount.Validate();
            _RequiredFieldValidatorRepeatCount.Validate();

            _RangeValidatorTicksOn.Validate();
            _RangeValidatorTicksOff.Validate();
            _RangeValidatorRepeat.Validate();
            _RangeValidatorBeep.Validate();

            _CustomValidatorTicksOn.Validate();
            _CustomValidatorTicksOff.Validate();

            allValid &= _RequiredFieldValidatorNumberTicksOn.IsValid;
            allValid &= _RequiredFieldValidatorNumberTicksOff.IsValid;
            allValid &= _RequiredFieldValidatorBeepCount.IsValid;
            allValid &= _RequiredFieldValidatorRepeatCount.IsValid;

            allValid &= _RangeValidatorTicksOn.IsValid;
            allValid &= _RangeValidatorTicksOff.IsValid;
            allValid &= _RangeValidatorRepeat.IsValid;
            allValid &= _RangeValidatorBeep.IsValid;

            allValid &= _CustomValidatorTicksOn.IsValid;
            allValid &= _CustomValidatorTicksOff.IsValid;

            return allValid;
        }

        #endregion

        #region Event Handlers

        private void _ComboBoxColorOn_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // SelectedIndex is -1 when nothing is chosen, and the tooltip is replaced with the
                // chosen color's Description only when an item is selected. Any exception,
                // including one from an item that is not an IDNameDescriptionLookupTable, goes to
                // the application's exception handler.
                if (_ComboBoxColorOn.SelectedIndex != -1)
                {
                    _ToolTip.SetToolTip(_ComboBoxColorOn, (_ComboBoxColorOn.SelectedItem as IDNameDescriptionLookupTable).Description);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        private void _ComboBoxColorOff_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // Performs the same tooltip update as the on-color handler, for the off-color
                // combo.
                if (_ComboBoxColorOff.SelectedIndex != -1)
                {
                    _ToolTip.SetToolTip(_ComboBoxColorOff, (_ComboBoxColorOff.SelectedItem as IDNameDescriptionLookupTable).Description);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }
        /// <summary>
        /// Valid unless both durations are zero: on=0 with off=5 passes, while on=0 with off=0
        /// fails. If either box does not parse, the exception is swallowed and e.Valid is left as
        /// the event arguments supplied it, leaving empty fields to the required-field validators.
        /// </summary>
        private void _CustomValidatorTicksOn_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                int ticksOn = Convert.ToInt16(_MaskedTextBoxTicksOn.Text);
                int ticksOff = Convert.ToInt16(_MaskedTextBoxTicksOff.Text);

                if (ticksOn == 0 && ticksOff == 0)
                {
                    e.Valid = false;
                }
                else
                {
                    e.Valid = true;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Applies the same rule as the ticks-on check, attached to the off box so that field is
        /// also checked against it.
        /// </summary>
        private void _CustomValidatorTicksOff_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                int ticksOn = Convert.ToInt16(_MaskedTextBoxTicksOn.Text);
                int ticksOff = Convert.ToInt16(_MaskedTextBoxTicksOff.Text);

                if (ticksOn == 0 && ticksOff == 0)
                {
                    e.Valid = false;
                }
                else
                {
                    e.Valid = true;
                }
            }
            catch
            {
            }
        }

        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Releases the components container only on explicit disposal, then defers to the base
        /// class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Each validator gets BeginInit before its properties are set and EndInit after them, with
        /// layout suspended throughout the setup.
        /// </summary>
        private void InitializeComponent()
        {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionTemporaryLed));
			this._ComboBoxColorOff = new System.Windows.Forms.ComboBox();
			this._ComboBoxColorOn = new System.Windows.Forms.ComboBox();
			this._LabelBeeps = new System.Windows.Forms.Label();
			this._LabelRepeat = new System.Windows.Forms.Label();
			this._LabelNumberTicksOff = new System.Windows.Forms.Label();
			this._LabelNumberTicksOn = new System.Windows.Forms.Label();
			this._LabelColorOffCode = new System.Windows.Forms.Label();
			this._LabelColorOnCode = new System.Windows.Forms.Label();
			this._CustomValidatorTicksOff = new TelmeVan.CustomValidation.CustomValidator();
			this._MaskedTextBoxTicksOff = new System.Windows.Forms.MaskedTextBox();
			this._RangeValidatorBeep = new TelmeVan.CustomValidation.RangeValidator();
			this._MaskedTextBoxBeepCount = new System.Windows.Forms.MaskedTextBox();
			this._RequiredFieldValidatorBeepCount = new TelmeVan.CustomValidation.RequiredFieldValidator();
			this._MaskedTextBoxRepeatCount = new System.Windows.Forms.MaskedTextBox();
			this._RangeValidatorTicksOn = new TelmeVan.CustomValidation.RangeValidator();
			this._MaskedTextBoxTicksOn = new System.Windows.Forms.MaskedTextBox();
			this._RangeValidatorTicksOff = new TelmeVan.CustomValidation.RangeValidator();
			this._RangeValidatorRepeat = new TelmeVan.CustomValidation.RangeValidator();
			this._RequiredFieldValidatorRepeatCount = new TelmeVan.CustomValidation.RequiredFieldValidator();
			this._RequiredFieldValidatorNumberTicksOff = new TelmeVan.CustomValidation.RequiredFieldValidator();
			this._RequiredFieldValidatorNumberTicksOn = new TelmeVan.CustomValidation.RequiredFieldValidator();
			this._CustomValidatorTicksOn = new TelmeVan.CustomValidation.CustomValidator();
			this._GroupBoxCommand.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._CustomValidatorTicksOff)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RangeValidatorBeep)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorBeepCount)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RangeValidatorTicksOn)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RangeValidatorTicksOff)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RangeValidatorRepeat)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorRepeatCount)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorNumberTicksOff)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorNumberTicksOn)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._CustomValidatorTicksOn)).BeginInit();
			this.SuspendLayout();
			// 
			// _GroupBoxCommand
			// 
			resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
			this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxBeepCount);
			this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxTicksOff);
			this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxRepeatCount);
			this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxTicksOn);
			this._GroupBoxCommand.Controls.Add(this._ComboBoxColorOff);
			this._GroupBoxCommand.Controls.Add(this._ComboBoxColorOn);
			this._GroupBoxCommand.Controls.Add(this._LabelBeeps);
			this._GroupBoxCommand.Controls.Add(this._LabelRepeat);
			this._GroupBoxCommand.Controls.Add(this._LabelNumberTicksOff);
			this._GroupBoxCommand.Controls.Add(this._LabelNumberTicksOn);
			this._GroupBoxCommand.Controls.Add(this._LabelColorOffCode);
			this._GroupBoxCommand.Controls.Add(this._LabelColorOnCode);
			this._ToolTip.SetToolTip(this._GroupBoxCommand, resources.GetString("_GroupBoxCommand.ToolTip"));
			this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._LabelColorOnCode, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._LabelColorOffCode, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._LabelNumberTicksOn, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._LabelNumberTicksOff, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._LabelRepeat, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._LabelBeeps, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._ComboBoxColorOn, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._ComboBoxColorOff, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxTicksOn, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxRepeatCount, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxTicksOff, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxBeepCount, 0);
			// 
			// _ButtonExecute
			// 
			resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
			this._ToolTip.SetToolTip(this._ButtonExecute, resources.GetString("_ButtonExecute.ToolTip"));
			// 
			// _ComboBoxColorOff
			// 
			resources.ApplyResources(this._ComboBoxColorOff, "_ComboBoxColorOff");
			this._ComboBoxColorOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this._ComboBoxColorOff.Name = "_ComboBoxColorOff";
			this._ToolTip.SetToolTip(this._ComboBoxColorOff, resources.GetString("_ComboBoxColorOff.ToolTip"));
			this._ComboBoxColorOff.SelectedIndexChanged += new System.EventHandler(this._ComboBoxColorOff_SelectedIndexChanged);
			// 
			// _ComboBoxColorOn
			// 
			resources.ApplyResources(this._ComboBoxColorOn, "_ComboBoxColorOn");
			this._ComboBoxColorOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this._ComboBoxColorOn.Name = "_ComboBoxColorOn";
			this._ToolTip.SetToolTip(this._ComboBoxColorOn, resources.GetString("_ComboBoxColorOn.ToolTip"));
			this._ComboBoxColorOn.SelectedIndexChanged += new System.EventHandler(this._ComboBoxColorOn_SelectedIndexChanged);
			// 
			// _LabelBeeps
			// 
			resources.ApplyResources(this._LabelBeeps, "_LabelBeeps");
			this._LabelBeeps.Name = "_LabelBeeps";
			this._ToolTip.SetToolTip(this._LabelBeeps, resources.GetString("_LabelBeeps.ToolTip"));
			// 
			// _LabelRepeat
			// 
			resources.ApplyResources(this._LabelRepeat, "_LabelRepeat");
			this._LabelRepeat.Name = "_LabelRepeat";
			this._ToolTip.SetToolTip(this._LabelRepeat, resources.GetString("_LabelRepeat.ToolTip"));
			// 
			// _LabelNumberTicksOff
			// 
			resources.ApplyResources(this._LabelNumberTicksOff, "_LabelNumberTicksOff");
			this._LabelNumberTicksOff.Name = "_LabelNumberTicksOff";
			this._ToolTip.SetToolTip(this._LabelNumberTicksOff, resources.GetString("_LabelNumberTicksOff.ToolTip"));
			// 
			// _LabelNumberTicksOn
			// 
			resources.ApplyResources(this._LabelNumberTicksOn, "_LabelNumberTicksOn");
			this._LabelNumberTicksOn.Name = "_LabelNumberTicksOn";
			this._ToolTip.SetToolTip(this._LabelNumberTicksOn, resources.GetString("_LabelNumberTicksOn.ToolTip"));
			// 
			// _LabelColorOffCode
			// 
			resources.ApplyResources(this._LabelColorOffCode, "_LabelColorOffCode");
			this._LabelColorOffCode.Name = "_LabelColorOffCode";
			this._ToolTip.SetToolTip(this._LabelColorOffCode, resources.GetString("_LabelColorOffCode.ToolTip"));
			// 
			// _LabelColorOnCode
			// 
			resources.ApplyResources(this._LabelColorOnCode, "_LabelColorOnCode");
			this._LabelColorOnCode.Name = "_LabelColorOnCode";
			this._ToolTip.SetToolTip(this._LabelColorOnCode, resources.GetString("_LabelColorOnCode.ToolTip"));
			// 
			// _CustomValidatorTicksOff
			// 
			this._CustomValidatorTicksOff.ControlToValidate = this._MaskedTextBoxTicksOff;
			resources.ApplyResources(this._CustomValidatorTicksOff, "_CustomValidatorTicksOff");
			this._CustomValidatorTicksOff.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorTicksOff_Validating);
			// 
			// _MaskedTextBoxTicksOff
			// 
			resources.ApplyResources(this._MaskedTextBoxTicksOff, "_MaskedTextBoxTicksOff");
			this._MaskedTextBoxTicksOff.AllowPromptAsInput = false;
			this._MaskedTextBoxTicksOff.AsciiOnly = true;
			this._MaskedTextBoxTicksOff.BeepOnError = true;
			this._MaskedTextBoxTicksOff.HidePromptOnLeave = true;
			this._MaskedTextBoxTicksOff.Name = "_MaskedTextBoxTicksOff";
			this._ToolTip.SetToolTip(this._MaskedTextBoxTicksOff, resources.GetString("_MaskedTextBoxTicksOff.ToolTip"));
			// 
			// _RangeValidatorBeep
			// 
			this._RangeValidatorBeep.ControlToValidate = this._MaskedTextBoxBeepCount;
			resources.ApplyResources(this._RangeValidatorBeep, "_RangeValidatorBeep");
			this._RangeValidatorBeep.MaximumValue = "15";
			this._RangeValidatorBeep.MinimumValue = "0";
			this._RangeValidatorBeep.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
			// 
			// _MaskedTextBoxBeepCount
			// 
			resources.ApplyResources(this._MaskedTextBoxBeepCount, "_MaskedTextBoxBeepCount");
			this._MaskedTextBoxBeepCount.AllowPromptAsInput = false;
			this._MaskedTextBoxBeepCount.AsciiOnly = true;
			this._MaskedTextBoxBeepCount.BeepOnError = true;
			this._MaskedTextBoxBeepCount.HidePromptOnLeave = true;
			this._MaskedTextBoxBeepCount.Name = "_MaskedTextBoxBeepCount";
			this._ToolTip.SetToolTip(this._MaskedTextBoxBeepCount, resources.GetString("_MaskedTextBoxBeepCount.ToolTip"));
			// 
			// _RequiredFieldValidatorBeepCount
			// 
			this._RequiredFieldValidatorBeepCount.ControlToValidate = this._MaskedTextBoxBeepCount;
			resources.ApplyResources(this._RequiredFieldValidatorBeepCount, "_RequiredFieldValidatorBeepCount");
			// 
			// _MaskedTextBoxRepeatCount
			// 
			resources.ApplyResources(this._MaskedTextBoxRepeatCount, "_MaskedTextBoxRepeatCount");
			this._MaskedTextBoxRepeatCount.AllowPromptAsInput = false;
			this._MaskedTextBoxRepeatCount.AsciiOnly = true;
			this._MaskedTextBoxRepeatCount.BeepOnError = true;
			this._MaskedTextBoxRepeatCount.HidePromptOnLeave = true;
			this._MaskedTextBoxRepeatCount.Name = "_MaskedTextBoxRepeatCount";
			this._ToolTip.SetToolTip(this._MaskedTextBoxRepeatCount, resources.GetString("_MaskedTextBoxRepeatCount.ToolTip"));
			// 
			// _RangeValidatorTicksOn
			// 
			this._RangeValidatorTicksOn.ControlToValidate = this._MaskedTextBoxTicksOn;
			resources.ApplyResources(this._RangeValidatorTicksOn, "_RangeValidatorTicksOn");
			this._RangeValidatorTicksOn.MaximumValue = "255";
			this._RangeValidatorTicksOn.MinimumValue = "0";
			this._RangeValidatorTicksOn.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
			// 
			// _MaskedTextBoxTicksOn
			// 
			resources.ApplyResources(this._MaskedTextBoxTicksOn, "_MaskedTextBoxTicksOn");
			this._MaskedTextBoxTicksOn.AllowPromptAsInput = false;
			this._MaskedTextBoxTicksOn.AsciiOnly = true;
			this._MaskedTextBoxTicksOn.BeepOnError = true;
			this._MaskedTextBoxTicksOn.HidePromptOnLeave = true;
			this._MaskedTextBoxTicksOn.Name = "_MaskedTextBoxTicksOn";
			this._ToolTip.SetToolTip(this._MaskedTextBoxTicksOn, resources.GetString("_MaskedTextBoxTicksOn.ToolTip"));
			// 
			// _RangeValidatorTicksOff
			// 
			this._RangeValidatorTicksOff.ControlToValidate = this._MaskedTextBoxTicksOff;
			resources.ApplyResources(this._RangeValidatorTicksOff, "_RangeValidatorTicksOff");
			this._RangeValidatorTicksOff.MaximumValue = "255";
			this._RangeValidatorTicksOff.MinimumValue = "0";
			this._RangeValidatorTicksOff.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
			// 
			// _RangeValidatorRepeat
			// 
			this._RangeValidatorRepeat.ControlToValidate = this._MaskedTextBoxRepeatCount;
			resources.ApplyResources(this._RangeValidatorRepeat, "_RangeValidatorRepeat");
			this._RangeValidatorRepeat.MaximumValue = "255";
			this._RangeValidatorRepeat.MinimumValue = "1";
			this._RangeValidatorRepeat.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
			// 
			// _RequiredFieldValidatorRepeatCount
			// 
			this._RequiredFieldValidatorRepeatCount.ControlToValidate = this._MaskedTextBoxRepeatCount;
			resources.ApplyResources(this._RequiredFieldValidatorRepeatCount, "_RequiredFieldValidatorRepeatCount");
			// 
			// _RequiredFieldValidatorNumberTicksOff
			// 
			this._RequiredFieldValidatorNumberTicksOff.ControlToValidate = this._MaskedTextBoxTicksOff;
			resources.ApplyResources(this._RequiredFieldValidatorNumberTicksOff, "_RequiredFieldValidatorNumberTicksOff");
			// 
			// _RequiredFieldValidatorNumberTicksOn
			// 
			this._RequiredFieldValidatorNumberTicksOn.ControlToValidate = this._MaskedTextBoxTicksOn;
			resources.ApplyResources(this._RequiredFieldValidatorNumberTicksOn, "_RequiredFieldValidatorNumberTicksOn");
			// 
			// _CustomValidatorTicksOn
			// 
			this._CustomValidatorTicksOn.ControlToValidate = this._MaskedTextBoxTicksOn;
			resources.ApplyResources(this._CustomValidatorTicksOn, "_CustomValidatorTicksOn");
			this._CustomValidatorTicksOn.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorTicksOn_Validating);
			// 
			// ActionTemporaryLed
			// 
			resources.ApplyResources(this, "$this");
			this.Name = "ActionTemporaryLed";
			this.ShowExecuteButton = true;
			this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
			this._GroupBoxCommand.ResumeLayout(false);
			this._GroupBoxCommand.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._CustomValidatorTicksOff)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RangeValidatorBeep)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorBeepCount)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RangeValidatorTicksOn)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RangeValidatorTicksOff)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RangeValidatorRepeat)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorRepeatCount)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorNumberTicksOff)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorNumberTicksOn)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._CustomValidatorTicksOn)).EndInit();
			this.ResumeLayout(false);
        }
        #endregion
    }
}
