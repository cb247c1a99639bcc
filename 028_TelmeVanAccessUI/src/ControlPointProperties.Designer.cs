#pragma warning disable 1591

namespace TelmeVan.AccessUI
{
	partial class ControlPointProperties
	{
		#region windows form designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ControlPointProperties));
            this._RangeValidatorDefaultPulse = new TelmeVan.CustomValidation.RangeValidator();
            this._TextBoxDefaultPulse = new System.Windows.Forms.TextBox();
            this._CustomValidatorOutput = new TelmeVan.CustomValidation.CustomValidator();
            this._ComboBoxOutput = new System.Windows.Forms.ComboBox();
            this._LabelOutput = new System.Windows.Forms.Label();
            this._LabelDefaultPulse = new System.Windows.Forms.Label();
            this._RequiredFieldValidatorDefaultPulse = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._LabelPulseTimeSeconds = new System.Windows.Forms.Label();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorDefaultPulse)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorOutput)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorDefaultPulse)).BeginInit();
            this.SuspendLayout();
            //
            // _TabControlProperties
            //
            helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            //
            // _TabPageMain
            //
            this._TabPageMain.Controls.Add(this._LabelPulseTimeSeconds);
            this._TabPageMain.Controls.Add(this._ComboBoxOutput);
            this._TabPageMain.Controls.Add(this._LabelOutput);
            this._TabPageMain.Controls.Add(this._TextBoxDefaultPulse);
            this._TabPageMain.Controls.Add(this._LabelDefaultPulse);
            helpProvider1.SetHelpKeyword(_TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            helpProvider1.SetShowHelp(_TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDefaultPulse, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDefaultPulse, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelOutput, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ComboBoxOutput, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelPulseTimeSeconds, 0);
            //
            // _TextBoxDescription
            //
            helpProvider1.SetHelpKeyword(_TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            helpProvider1.SetShowHelp(_TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            //
            // _TextBoxName
            //
            helpProvider1.SetHelpKeyword(_TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            helpProvider1.SetShowHelp(_TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            //
            // _LabelImage
            //
            helpProvider1.SetHelpKeyword(_LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            helpProvider1.SetShowHelp(_LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            //
            // _LabelInstructions
            //
            helpProvider1.SetHelpKeyword(_LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            helpProvider1.SetShowHelp(_LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(_LabelInstructions, "_LabelInstructions");
            //
            // _ButtonCancel
            //
            helpProvider1.SetHelpKeyword(_ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            helpProvider1.SetShowHelp(_ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            //
            // _ButtonOK
            //
            helpProvider1.SetHelpKeyword(_ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            helpProvider1.SetShowHelp(_ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            //
            // _LabelDescription
            //
            helpProvider1.SetHelpKeyword(_LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            helpProvider1.SetShowHelp(_LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            //
            // _LabelName
            //
            helpProvider1.SetHelpKeyword(_LabelName, resources.GetString("_LabelName.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            helpProvider1.SetShowHelp(_LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            //
            // _RangeValidatorDefaultPulse
            //
            this._RangeValidatorDefaultPulse.ControlToValidate = this._TextBoxDefaultPulse;
            resources.ApplyResources(this._RangeValidatorDefaultPulse, "_RangeValidatorDefaultPulse");
            this._RangeValidatorDefaultPulse.MaximumValue = "255";
            this._RangeValidatorDefaultPulse.MinimumValue = "0";
            this._RangeValidatorDefaultPulse.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            //
            // _TextBoxDefaultPulse
            //
            this.helpProvider1.SetHelpKeyword(this._TextBoxDefaultPulse, resources.GetString("_TextBoxDefaultPulse.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDefaultPulse, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDefaultPulse.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxDefaultPulse, "_TextBoxDefaultPulse");
            this._TextBoxDefaultPulse.Name = "_TextBoxDefaultPulse";
            this.helpProvider1.SetShowHelp(this._TextBoxDefaultPulse, ((bool)(resources.GetObject("_TextBoxDefaultPulse.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxDefaultPulse, resources.GetString("_TextBoxDefaultPulse.ToolTip"));
            //
            // _CustomValidatorOutput
            //
            this._CustomValidatorOutput.ControlToValidate = this._ComboBoxOutput;
            resources.ApplyResources(this._CustomValidatorOutput, "_CustomValidatorOutput");
            this._CustomValidatorOutput.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorOutput_Validating);
            //
            // _ComboBoxOutput
            //
            this._ComboBoxOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxOutput, resources.GetString("_ComboBoxOutput.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxOutput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxOutput.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxOutput, "_ComboBoxOutput");
            this._ComboBoxOutput.Name = "_ComboBoxOutput";
            this.helpProvider1.SetShowHelp(this._ComboBoxOutput, ((bool)(resources.GetObject("_ComboBoxOutput.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxOutput, resources.GetString("_ComboBoxOutput.ToolTip"));
            //
            // _LabelOutput
            //
            this.helpProvider1.SetHelpKeyword(this._LabelOutput, resources.GetString("_LabelOutput.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelOutput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelOutput.HelpNavigator"))));
            resources.ApplyResources(this._LabelOutput, "_LabelOutput");
            this._LabelOutput.Name = "_LabelOutput";
            this.helpProvider1.SetShowHelp(this._LabelOutput, ((bool)(resources.GetObject("_LabelOutput.ShowHelp"))));
            //
            // _LabelDefaultPulse
            //
            this.helpProvider1.SetHelpKeyword(this._LabelDefaultPulse, resources.GetString("_LabelDefaultPulse.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDefaultPulse, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDefaultPulse.HelpNavigator"))));
            resources.ApplyResources(this._LabelDefaultPulse, "_LabelDefaultPulse");
            this._LabelDefaultPulse.Name = "_LabelDefaultPulse";
            this.helpProvider1.SetShowHelp(this._LabelDefaultPulse, ((bool)(resources.GetObject("_LabelDefaultPulse.ShowHelp"))));
            //
            // _RequiredFieldValidatorDefaultPulse
            //
            this._RequiredFieldValidatorDefaultPulse.ControlToValidate = this._TextBoxDefaultPulse;
            resources.ApplyResources(this._RequiredFieldValidatorDefaultPulse, "_RequiredFieldValidatorDefaultPulse");
            //
            // _LabelPulseTimeSeconds
            //
            resources.ApplyResources(this._LabelPulseTimeSeconds, "_LabelPulseTimeSeconds");
            this.helpProvider1.SetHelpKeyword(this._LabelPulseTimeSeconds, resources.GetString("_LabelPulseTimeSeconds.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelPulseTimeSeconds, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelPulseTimeSeconds.HelpNavigator"))));
            this._LabelPulseTimeSeconds.Name = "_LabelPulseTimeSeconds";
            this.helpProvider1.SetShowHelp(this._LabelPulseTimeSeconds, ((bool)(resources.GetObject("_LabelPulseTimeSeconds.ShowHelp"))));
            //
            // $this
            //
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "ControlPointProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorDefaultPulse)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorOutput)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorDefaultPulse)).EndInit();
            this.ResumeLayout(false);
        }
		#endregion

		#region Methods
		/// <summary>
		/// Clean up any resources being used.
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
		#endregion

		#region declarations
		System.ComponentModel.IContainer components;

		private ControlPoint _controlPoint;
        private TelmeVan.CustomValidation.RangeValidator _RangeValidatorDefaultPulse;
        private System.Windows.Forms.ComboBox _ComboBoxOutput;
        private System.Windows.Forms.Label _LabelOutput;
        private System.Windows.Forms.TextBox _TextBoxDefaultPulse;
        private System.Windows.Forms.Label _LabelDefaultPulse;
        private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorDefaultPulse;
        private System.Windows.Forms.Label _LabelPulseTimeSeconds;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private TelmeVan.CustomValidation.CustomValidator _CustomValidatorOutput;
		#endregion
	}
}
#pragma warning restore 1591
