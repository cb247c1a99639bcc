using System;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Extensions;
namespace TelmeVan.AccessUI
{
    public class OutputProperties : PropertiesBase
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox _groupBoxOfflineState;
        private System.Windows.Forms.RadioButton _radioButtonNoChange;
        private System.Windows.Forms.RadioButton _radioButtonInActive;
        private System.Windows.Forms.RadioButton _radioButtonActive;
        private System.Windows.Forms.ComboBox _comboBoxRelayMode;
        private System.Windows.Forms.HelpProvider _helpProvider;
        private System.Windows.Forms.Label _labelRelayMode;
        private Output _output;
        private SIO _sio;


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OutputProperties));
            this._groupBoxOfflineState = new System.Windows.Forms.GroupBox();
            this._radioButtonNoChange = new System.Windows.Forms.RadioButton();
            this._radioButtonInActive = new System.Windows.Forms.RadioButton();
            this._radioButtonActive = new System.Windows.Forms.RadioButton();
            this._comboBoxRelayMode = new System.Windows.Forms.ComboBox();
            this._labelRelayMode = new System.Windows.Forms.Label();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this._groupBoxOfflineState.SuspendLayout();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._helpProvider.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._groupBoxOfflineState);
            this._TabPageMain.Controls.Add(this._comboBoxRelayMode);
            this._TabPageMain.Controls.Add(this._labelRelayMode);
            this._helpProvider.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelRelayMode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxRelayMode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupBoxOfflineState, 0);
            // 
            // _TextBoxDescription
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxDescription, "_TextBoxDescription");
            this._helpProvider.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            // 
            // _TextBoxName
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            // 
            // _LabelImage
            // 
            this._helpProvider.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            // 
            // _LabelInstructions
            // 
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _ButtonCancel
            // 
            this._helpProvider.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            this._helpProvider.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            // 
            // _LabelDescription
            // 
            this._helpProvider.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            resources.ApplyResources(this._LabelDescription, "_LabelDescription");
            this._helpProvider.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            this._helpProvider.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _groupBoxOfflineState
            // 
            this._groupBoxOfflineState.Controls.Add(this._radioButtonNoChange);
            this._groupBoxOfflineState.Controls.Add(this._radioButtonInActive);
            this._groupBoxOfflineState.Controls.Add(this._radioButtonActive);
            this._helpProvider.SetHelpKeyword(this._groupBoxOfflineState, resources.GetString("_groupBoxOfflineState.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._groupBoxOfflineState, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_groupBoxOfflineState.HelpNavigator"))));
            resources.ApplyResources(this._groupBoxOfflineState, "_groupBoxOfflineState");
            this._groupBoxOfflineState.Name = "_groupBoxOfflineState";
            this._helpProvider.SetShowHelp(this._groupBoxOfflineState, ((bool)(resources.GetObject("_groupBoxOfflineState.ShowHelp"))));
            this._groupBoxOfflineState.TabStop = false;
            // 
            // _radioButtonNoChange
            // 
            this._radioButtonNoChange.Checked = true;
            this._helpProvider.SetHelpKeyword(this._radioButtonNoChange, resources.GetString("_radioButtonNoChange.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._radioButtonNoChange, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_radioButtonNoChange.HelpNavigator"))));
            resources.ApplyResources(this._radioButtonNoChange, "_radioButtonNoChange");
            this._radioButtonNoChange.Name = "_radioButtonNoChange";
            this._helpProvider.SetShowHelp(this._radioButtonNoChange, ((bool)(resources.GetObject("_radioButtonNoChange.ShowHelp"))));
            this._radioButtonNoChange.TabStop = true;
            this._ToolTip.SetToolTip(this._radioButtonNoChange, resources.GetString("_radioButtonNoChange.ToolTip"));
            // 
            // _radioButtonInActive
            // 
            this._helpProvider.SetHelpKeyword(this._radioButtonInActive, resources.GetString("_radioButtonInActive.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._radioButtonInActive, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_radioButtonInActive.HelpNavigator"))));
            resources.ApplyResources(this._radioButtonInActive, "_radioButtonInActive");
            this._radioButtonInActive.Name = "_radioButtonInActive";
            this._helpProvider.SetShowHelp(this._radioButtonInActive, ((bool)(resources.GetObject("_radioButtonInActive.ShowHelp"))));
            this._ToolTip.SetToolTip(this._radioButtonInActive, resources.GetString("_radioButtonInActive.ToolTip"));
            // 
            // _radioButtonActive
            // 
            this._helpProvider.SetHelpKeyword(this._radioButtonActive, resources.GetString("_radioButtonActive.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._radioButtonActive, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_radioButtonActive.HelpNavigator"))));
            resources.ApplyResources(this._radioButtonActive, "_radioButtonActive");
            this._radioButtonActive.Name = "_radioButtonActive";
            this._helpProvider.SetShowHelp(this._radioButtonActive, ((bool)(resources.GetObject("_radioButtonActive.ShowHelp"))));
            this._ToolTip.SetToolTip(this._radioButtonActive, resources.GetString("_radioButtonActive.ToolTip"));
            // 
            // _comboBoxRelayMode
            // 
            this._comboBoxRelayMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxRelayMode, resources.GetString("_comboBoxRelayMode.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxRelayMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxRelayMode.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxRelayMode, "_comboBoxRelayMode");
            this._comboBoxRelayMode.Name = "_comboBoxRelayMode";
            this._helpProvider.SetShowHelp(this._comboBoxRelayMode, ((bool)(resources.GetObject("_comboBoxRelayMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxRelayMode, resources.GetString("_comboBoxRelayMode.ToolTip"));
            // 
            // _labelRelayMode
            // 
            this._helpProvider.SetHelpKeyword(this._labelRelayMode, resources.GetString("_labelRelayMode.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelRelayMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelRelayMode.HelpNavigator"))));
            resources.ApplyResources(this._labelRelayMode, "_labelRelayMode");
            this._labelRelayMode.Name = "_labelRelayMode";
            this._helpProvider.SetShowHelp(this._labelRelayMode, ((bool)(resources.GetObject("_labelRelayMode.ShowHelp"))));
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "OutputProperties";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this._groupBoxOfflineState.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
        [System.ComponentModel.Localizable(false)]
        public OutputProperties(Output output)
        {
            // This call is required by the Windows Form Designer.
            this.InitializeComponent();
            this._AccessObject = output;
            this._output = output;
            _sio = new SIO(_output.SIO_ID);
            this._helpProvider.HelpNamespace = System.Windows.Forms.Application.StartupPath + "\\" +
                        System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\EvroTec.chm";

        }

        [System.ComponentModel.Localizable(false)]
        public OutputProperties(Output output, Boolean isEditmode)
        {
            // This call is required by the Windows Form Designer.
            this.InitializeComponent();
            this._AccessObject = output;
            this._output = output;
            _sio = new SIO(_output.SIO_ID);
            this._helpProvider.HelpNamespace = System.Windows.Forms.Application.StartupPath + "\\" +
                        System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\EvroTec.chm";
            this.IsEditMode = isEditmode;
        }

        protected override void LoadControls()
        {
            try
            {
                var relayModeLookupTable = TelmeVan.LookupTables.LookupTable.RelayMode;
                
                if (_sio.IsLegacyHardware)
                {
                    relayModeLookupTable = TelmeVan.LookupTables.LookupTable.RelayMode.Where(a => a.ID == 0).ToArray();
                }
                
                TelmeVan.LookupTables.LookupTable.SetLookupTableToCombobox(this._comboBoxRelayMode, relayModeLookupTable);
                this._TextBoxName.Text = this._output.Name;
                this._TextBoxDescription.Text = this._output.Description;
                this._comboBoxRelayMode.SelectedValue = this._output.RelayMode_ID & 1;
                this._radioButtonActive.Checked = (this._output.RelayMode_ID & 16) > 0;
                this._radioButtonInActive.Checked = (this._output.RelayMode_ID & 32) > 0;
                this._radioButtonNoChange.Checked = (this._output.RelayMode_ID & (16 | 32)) == 0;
                if (AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging || _sio.IsLegacyHardware)
                {
                    this._groupBoxOfflineState.Visible = false;
                }
            }
            catch (TelmeVan.Data.IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                TelmeVan.Data.AccessUIException idEx = new TelmeVan.Data.AccessUIException(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(idEx))
                    throw idEx;
            }
        }

        protected override void GetControls()
        {
            try
            {
                _output.Name = this._TextBoxName.Text.Trim();
                _output.Description = this._TextBoxDescription.Text.Trim();
                int relayMode = Convert.ToInt16(this._comboBoxRelayMode.SelectedValue);
                if (this._radioButtonActive.Checked) relayMode |= 16;
                if (this._radioButtonInActive.Checked) relayMode |= 32;
                _output.RelayMode_ID = relayMode;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                TelmeVan.Data.AccessUIException idEx = new TelmeVan.Data.AccessUIException(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(idEx))
                    throw idEx;
            }
        }
    }
}
