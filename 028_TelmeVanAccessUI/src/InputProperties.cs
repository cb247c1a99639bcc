/*
 * Shows and edits one Input record in a properties dialog. Each constructor builds the form, keeps
 * the input, and loads its SIO. LoadControls copies the input into the controls and fills the
 * conversion-table list, which the SIO type can narrow or lock. GetControls writes the trimmed and
 * converted values back onto the same input. Errors in either step go to AppContext.One.ExHandler
 * and are rethrown only when it returns true.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Linq;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    public class InputProperties : PropertiesBase
    {
        private const short SioTypeHidKeyboard = 93;
        private const short SioTypeRackArmor = 105;
        /// <summary>
        /// The only conversion entry offered when the SIO's type equals SioTypeHidKeyboard.
        /// </summary>
        private const int ConversionIdHidScanner = 2;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ComboBox _comboBoxConvTable;
        private System.Windows.Forms.Label _labelConversionTable;
        private System.Windows.Forms.TextBox _textBoxHoldTime;
        private System.Windows.Forms.TextBox _textBoxDebounce;
        private System.Windows.Forms.Label _labelHoldTime;

        private CustomValidation.RequiredFieldValidator _requiredFieldValidatorDebounce;
        /// <summary>
        /// Debounce must be an integer from 2 to 15 inclusive.
        /// </summary>
        private CustomValidation.RangeValidator _rangeValidatorDebounce;
        private CustomValidation.RequiredFieldValidator _requiredFieldValidatorHoldTime;
        /// <summary>
        /// Hold time must be an integer from 0 to 15 inclusive.
        /// </summary>
        private CustomValidation.RangeValidator _rangeValidatorHoldTime;
        private System.Windows.Forms.HelpProvider _helpProvider;
        private Label _labelDebounce;

        /// <summary>
        /// The same object as _AccessObject, so values written by GetControls land on the caller's
        /// input.
        /// </summary>
        private readonly Input _input;
        private readonly SIO _sio;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(InputProperties));
            this._requiredFieldValidatorDebounce = new CustomValidation.RequiredFieldValidator();
            this._textBoxDebounce = new System.Windows.Forms.TextBox();
            this._rangeValidatorDebounce = new CustomValidation.RangeValidator();
            this._requiredFieldValidatorHoldTime = new CustomValidation.RequiredFieldValidator();
            this._textBoxHoldTime = new System.Windows.Forms.TextBox();
            this._rangeValidatorHoldTime = new CustomValidation.RangeValidator();
            this._comboBoxConvTable = new System.Windows.Forms.ComboBox();
            this._labelHoldTime = new System.Windows.Forms.Label();
            this._labelDebounce = new System.Windows.Forms.Label();
            this._labelConversionTable = new System.Windows.Forms.Label();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorDebounce)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorDebounce)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorHoldTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorHoldTime)).BeginInit();
            this.SuspendLayout();
            this._helpProvider.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._textBoxHoldTime);
            this._TabPageMain.Controls.Add(this._textBoxDebounce);
            this._TabPageMain.Controls.Add(this._comboBoxConvTable);
            this._TabPageMain.Controls.Add(this._labelHoldTime);
            this._TabPageMain.Controls.Add(this._labelDebounce);
            this._TabPageMain.Controls.Add(this._labelConversionTable);
            this._helpProvider.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelConversionTable, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelDebounce, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelHoldTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxConvTable, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxDebounce, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxHoldTime, 0);
            this._helpProvider.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            this._helpProvider.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            this._helpProvider.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._helpProvider.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            this._helpProvider.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            this._helpProvider.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            this._helpProvider.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _requiredFieldValidatorDebounce
            // 
            this._requiredFieldValidatorDebounce.ControlToValidate = this._textBoxDebounce;
            resources.ApplyResources(this._requiredFieldValidatorDebounce, "_RequiredFieldValidatorDebounce");
            // 
            // _textBoxDebounce
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxDebounce, resources.GetString("_TextBoxDebounce.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxDebounce, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDebounce.HelpNavigator"))));
            resources.ApplyResources(this._textBoxDebounce, "_TextBoxDebounce");
            this._textBoxDebounce.Name = "_TextBoxDebounce";
            this._helpProvider.SetShowHelp(this._textBoxDebounce, ((bool)(resources.GetObject("_TextBoxDebounce.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxDebounce, resources.GetString("_TextBoxDebounce.ToolTip"));
            // 
            // _rangeValidatorDebounce
            //             
            this._rangeValidatorDebounce.ControlToValidate = this._textBoxDebounce;
            resources.ApplyResources(this._rangeValidatorDebounce, "_RangeValidatorDebounce");
            this._rangeValidatorDebounce.MaximumValue = "15";
            this._rangeValidatorDebounce.MinimumValue = "2";
            this._rangeValidatorDebounce.Type = CustomValidation.ValidationDataType.Integer;
            // 
            // _requiredFieldValidatorHoldTime
            // 
            this._requiredFieldValidatorHoldTime.ControlToValidate = this._textBoxHoldTime;
            resources.ApplyResources(this._requiredFieldValidatorHoldTime, "_RequiredFieldValidatorHoldTime");
            // 
            // _textBoxHoldTime
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxHoldTime, resources.GetString("_TextBoxHoldTime.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxHoldTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxHoldTime.HelpNavigator"))));
            resources.ApplyResources(this._textBoxHoldTime, "_TextBoxHoldTime");
            this._textBoxHoldTime.Name = "_TextBoxHoldTime";
            this._helpProvider.SetShowHelp(this._textBoxHoldTime, ((bool)(resources.GetObject("_TextBoxHoldTime.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxHoldTime, resources.GetString("_TextBoxHoldTime.ToolTip"));
            // 
            // _rangeValidatorHoldTime
            // 
            this._rangeValidatorHoldTime.ControlToValidate = this._textBoxHoldTime;
            resources.ApplyResources(this._rangeValidatorHoldTime, "_RangeValidatorHoldTime");
            this._rangeValidatorHoldTime.MaximumValue = "15";
            this._rangeValidatorHoldTime.MinimumValue = "0";
            this._rangeValidatorHoldTime.Type = CustomValidation.ValidationDataType.Integer;
            // 
            // _comboBoxConvTable
            // 
            this._comboBoxConvTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxConvTable, resources.GetString("_ComboBoxConvTable.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxConvTable, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxConvTable.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxConvTable, "_ComboBoxConvTable");
            this._comboBoxConvTable.Name = "_ComboBoxConvTable";
            this._helpProvider.SetShowHelp(this._comboBoxConvTable, ((bool)(resources.GetObject("_ComboBoxConvTable.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxConvTable, resources.GetString("_ComboBoxConvTable.ToolTip"));
            // 
            // _labelHoldTime
            // 
            this._helpProvider.SetHelpKeyword(this._labelHoldTime, resources.GetString("_LabelHoldTime.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelHoldTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelHoldTime.HelpNavigator"))));
            resources.ApplyResources(this._labelHoldTime, "_LabelHoldTime");
            this._labelHoldTime.Name = "_LabelHoldTime";
            this._helpProvider.SetShowHelp(this._labelHoldTime, ((bool)(resources.GetObject("_LabelHoldTime.ShowHelp"))));
            // 
            // _labelDebounce
            // 
            this._helpProvider.SetHelpKeyword(this._labelDebounce, resources.GetString("_LabelDebounce.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelDebounce, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDebounce.HelpNavigator"))));
            resources.ApplyResources(this._labelDebounce, "_LabelDebounce");
            this._labelDebounce.Name = "_LabelDebounce";
            this._helpProvider.SetShowHelp(this._labelDebounce, ((bool)(resources.GetObject("_LabelDebounce.ShowHelp"))));
            // 
            // _labelConversionTable
            // 
            this._helpProvider.SetHelpKeyword(this._labelConversionTable, resources.GetString("_LabelConversionTable.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelConversionTable, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelConversionTable.HelpNavigator"))));
            resources.ApplyResources(this._labelConversionTable, "_LabelConversionTable");
            this._labelConversionTable.Name = "_LabelConversionTable";
            this._helpProvider.SetShowHelp(this._labelConversionTable, ((bool)(resources.GetObject("_LabelConversionTable.ShowHelp"))));
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "InputProperties";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorDebounce)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorDebounce)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorHoldTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorHoldTime)).EndInit();
            this.ResumeLayout(false);
        }

        [Localizable(false)]
        public InputProperties( Input input )
            : base()
        {
            InitializeComponent();

            _AccessObject = input;  // Main Data Object		
            _input = input;
            // Built from the input's SIO_ID; LoadControls reads its type to choose the conversion
            // list.
            _sio = new SIO(_input.SIO_ID);

            // Help file path sits in a subfolder named after the current UI culture, so a culture
            // such as fr-FR reads fr-FR\EvroTec.chm under the startup folder.
            this._helpProvider.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\EvroTec.chm";
        }

        [Localizable(false)]
        public InputProperties(Input input, bool isEditMode)
            : base()
        {
            InitializeComponent();

            _AccessObject = input;  // Main Data Object
            _input = input;
            _sio = new SIO(_input.SIO_ID);

            this._helpProvider.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\EvroTec.chm";
            // Same set-up as the single-argument constructor, plus the edit-mode flag.
            IsEditMode = isEditMode;
        }

        protected override void LoadControls()
        {
            try {
                List<InputScannerConversionTable> convTable;
                if (_sio.SIOType_ID == SioTypeHidKeyboard) {
                    convTable = LookupTable.InputScannerConversion.Where(insc => insc.IcvtId == ConversionIdHidScanner).ToList();
                }
                else {
                    convTable = LookupTable.InputScannerConversion.ToList();
                }

                this._comboBoxConvTable.DisplayMember = "Description";
                this._comboBoxConvTable.ValueMember = "IcvtId";
                // DisplayMember and ValueMember are set before the data source, so the items bind
                // by Description and SelectedValue matches IcvtId.
                this._comboBoxConvTable.DataSource = convTable;

                this._TextBoxName.Text = this._input.Name;
                this._TextBoxDescription.Text = this._input.Description;

                // Checked with a separate database query by SIO_ID rather than _sio; the list is
                // pinned to its first entry and cannot be changed.
                if ( IsRackArmorSio( this._input.SIO_ID ) ) {
                    _comboBoxConvTable.SelectedIndex = 0;
                    _comboBoxConvTable.Enabled = false;
                }
                else if ( this._input.ICVT_ID != -1 ) {
                    this._comboBoxConvTable.SelectedValue = this._input.ICVT_ID;
                }
                else {
                    _comboBoxConvTable.SelectedIndex = 0;
                }

                this._textBoxDebounce.Text = this._input.Debounce.ToString(CultureInfo.InvariantCulture);
                this._textBoxHoldTime.Text = this._input.HoldTime.ToString(CultureInfo.InvariantCulture);
            } catch (IDDataException ex) {
                // Data exceptions go to the handler unwrapped; when it returns false they are
                // swallowed and the form keeps whatever was loaded so far.
                if (AppContext.One.ExHandler.Handle(ex)) {
                    throw;
                }
            } catch (Exception ex) {
                ex.WriteToTrace();
                AccessUIException exAnyway = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(exAnyway)) {
                    throw exAnyway;
                }
            }
        }

        protected override void GetControls()
        {
            try {
                this._input.Name = this._TextBoxName.Text.Trim();
                this._input.Description = this._TextBoxDescription.Text.Trim();
                // A null SelectedValue converts to 0; text outside the short range throws, and
                // fields already assigned above stay changed on the input.
                this._input.ICVT_ID = Convert.ToInt16(this._comboBoxConvTable.SelectedValue);
                this._input.Debounce = Convert.ToInt16(this._textBoxDebounce.Text.Trim());
                this._input.HoldTime = Convert.ToInt16(this._textBoxHoldTime.Text.Trim());
            } catch (Exception ex) {
                ex.WriteToTrace();
                AccessUIException exAnyway = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(exAnyway)) {
                    throw exAnyway;
                }
            }
        }

        /// <summary>
        /// Opens its own data context for each call and returns true when a SIO with this id has
        /// type SioTypeRackArmor.
        /// </summary>
        private static bool IsRackArmorSio(int sioId) {
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                return dc.SIOs.Any(s => s.SIO_ID == sioId && s.SIOType_ID == SioTypeRackArmor);
            }
        }
    }
}
