namespace TelmeVan.AccessUI.Controls
{
    partial class ActionLcdWriteText
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionLcdWriteText));
            this._TextBoxOutputText = new System.Windows.Forms.TextBox();
            this._LabelDisplayText = new System.Windows.Forms.Label();
            this._LabelTextPosition = new System.Windows.Forms.Label();
            this._CheckBoxRow = new System.Windows.Forms.CheckBox();
            this._LabelToneTime = new System.Windows.Forms.Label();
            this._ComboBoxTone = new System.Windows.Forms.ComboBox();
            this._LabelTone = new System.Windows.Forms.Label();
            this._LabelTempTime = new System.Windows.Forms.Label();
            this._RadioButtonPermanent = new System.Windows.Forms.RadioButton();
            this._RadioButtonTemporary = new System.Windows.Forms.RadioButton();
            this._MaskedTextBoxTempTime = new System.Windows.Forms.MaskedTextBox();
            this._MaskedTextBoxColumnPosition = new System.Windows.Forms.MaskedTextBox();
            this._MaskedTextBoxToneTime = new System.Windows.Forms.MaskedTextBox();
            this._RequiredFieldValidatorDuration = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorToneTime = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RequiredFieldValidatorTextColumn = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RangeValidatorDuration = new TelmeVan.CustomValidation.RangeValidator();
            this._RangeValidatorToneTime = new TelmeVan.CustomValidation.RangeValidator();
            this._RangeValidatorTextColumn = new TelmeVan.CustomValidation.RangeValidator();
            this._GroupBoxCommand.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorDuration)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorToneTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorTextColumn)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorDuration)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorToneTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorTextColumn)).BeginInit();
            this.SuspendLayout();
            // 
            // _GroupBoxCommand
            // 
            this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxToneTime);
            this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxColumnPosition);
            this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxTempTime);
            this._GroupBoxCommand.Controls.Add(this._TextBoxOutputText);
            this._GroupBoxCommand.Controls.Add(this._LabelDisplayText);
            this._GroupBoxCommand.Controls.Add(this._LabelTextPosition);
            this._GroupBoxCommand.Controls.Add(this._CheckBoxRow);
            this._GroupBoxCommand.Controls.Add(this._LabelToneTime);
            this._GroupBoxCommand.Controls.Add(this._ComboBoxTone);
            this._GroupBoxCommand.Controls.Add(this._LabelTone);
            this._GroupBoxCommand.Controls.Add(this._LabelTempTime);
            this._GroupBoxCommand.Controls.Add(this._RadioButtonPermanent);
            this._GroupBoxCommand.Controls.Add(this._RadioButtonTemporary);
            resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
            this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._RadioButtonTemporary, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._RadioButtonPermanent, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelTempTime, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelTone, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._ComboBoxTone, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelToneTime, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._CheckBoxRow, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelTextPosition, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelDisplayText, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._TextBoxOutputText, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxTempTime, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxColumnPosition, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxToneTime, 0);
            // 
            // _ButtonExecute
            // 
            resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
            // 
            // _TextBoxOutputText
            // 
            resources.ApplyResources(this._TextBoxOutputText, "_TextBoxOutputText");
            this._TextBoxOutputText.Name = "_TextBoxOutputText";
            this._ToolTip.SetToolTip(this._TextBoxOutputText, resources.GetString("_TextBoxOutputText.ToolTip"));
            // 
            // _LabelDisplayText
            // 
            resources.ApplyResources(this._LabelDisplayText, "_LabelDisplayText");
            this._LabelDisplayText.Name = "_LabelDisplayText";
            // 
            // _LabelTextPosition
            // 
            resources.ApplyResources(this._LabelTextPosition, "_LabelTextPosition");
            this._LabelTextPosition.Name = "_LabelTextPosition";
            // 
            // _CheckBoxRow
            // 
            resources.ApplyResources(this._CheckBoxRow, "_CheckBoxRow");
            this._CheckBoxRow.Name = "_CheckBoxRow";
            this._CheckBoxRow.UseVisualStyleBackColor = true;
            // 
            // _LabelToneTime
            // 
            resources.ApplyResources(this._LabelToneTime, "_LabelToneTime");
            this._LabelToneTime.Name = "_LabelToneTime";
            // 
            // _ComboBoxTone
            // 
            this._ComboBoxTone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this._ComboBoxTone, "_ComboBoxTone");
            this._ComboBoxTone.Name = "_ComboBoxTone";
            this._ToolTip.SetToolTip(this._ComboBoxTone, resources.GetString("_ComboBoxTone.ToolTip"));
            this._ComboBoxTone.SelectedIndexChanged += new System.EventHandler(this._ComboBoxTone_SelectedIndexChanged);
            // 
            // _LabelTone
            // 
            resources.ApplyResources(this._LabelTone, "_LabelTone");
            this._LabelTone.Name = "_LabelTone";
            // 
            // _LabelTempTime
            // 
            resources.ApplyResources(this._LabelTempTime, "_LabelTempTime");
            this._LabelTempTime.Name = "_LabelTempTime";
            // 
            // _RadioButtonPermanent
            // 
            resources.ApplyResources(this._RadioButtonPermanent, "_RadioButtonPermanent");
            this._RadioButtonPermanent.Checked = true;
            this._RadioButtonPermanent.Name = "_RadioButtonPermanent";
            this._RadioButtonPermanent.TabStop = true;
            this._RadioButtonPermanent.UseVisualStyleBackColor = true;
            // 
            // _RadioButtonTemporary
            // 
            resources.ApplyResources(this._RadioButtonTemporary, "_RadioButtonTemporary");
            this._RadioButtonTemporary.Name = "_RadioButtonTemporary";
            this._RadioButtonTemporary.TabStop = true;
            this._RadioButtonTemporary.UseVisualStyleBackColor = true;
            // 
            // _MaskedTextBoxTempTime
            // 
            this._MaskedTextBoxTempTime.AllowPromptAsInput = false;
            this._MaskedTextBoxTempTime.AsciiOnly = true;
            this._MaskedTextBoxTempTime.BeepOnError = true;
            this._MaskedTextBoxTempTime.HidePromptOnLeave = true;
            resources.ApplyResources(this._MaskedTextBoxTempTime, "_MaskedTextBoxTempTime");
            this._MaskedTextBoxTempTime.Name = "_MaskedTextBoxTempTime";
            this._ToolTip.SetToolTip(this._MaskedTextBoxTempTime, resources.GetString("_MaskedTextBoxTempTime.ToolTip"));
            // 
            // _MaskedTextBoxColumnPosition
            // 
            this._MaskedTextBoxColumnPosition.AllowPromptAsInput = false;
            this._MaskedTextBoxColumnPosition.AsciiOnly = true;
            this._MaskedTextBoxColumnPosition.BeepOnError = true;
            this._MaskedTextBoxColumnPosition.HidePromptOnLeave = true;
            resources.ApplyResources(this._MaskedTextBoxColumnPosition, "_MaskedTextBoxColumnPosition");
            this._MaskedTextBoxColumnPosition.Name = "_MaskedTextBoxColumnPosition";
            this._ToolTip.SetToolTip(this._MaskedTextBoxColumnPosition, resources.GetString("_MaskedTextBoxColumnPosition.ToolTip"));
            // 
            // _MaskedTextBoxToneTime
            // 
            this._MaskedTextBoxToneTime.AllowPromptAsInput = false;
            this._MaskedTextBoxToneTime.AsciiOnly = true;
            this._MaskedTextBoxToneTime.BeepOnError = true;
            this._MaskedTextBoxToneTime.HidePromptOnLeave = true;
            resources.ApplyResources(this._MaskedTextBoxToneTime, "_MaskedTextBoxToneTime");
            this._MaskedTextBoxToneTime.Name = "_MaskedTextBoxToneTime";
            this._ToolTip.SetToolTip(this._MaskedTextBoxToneTime, resources.GetString("_MaskedTextBoxToneTime.ToolTip"));
            // 
            // _RequiredFieldValidatorDuration
            // 
            this._RequiredFieldValidatorDuration.ControlToValidate = this._MaskedTextBoxTempTime;
            resources.ApplyResources(this._RequiredFieldValidatorDuration, "_RequiredFieldValidatorDuration");
            // 
            // _RequiredFieldValidatorToneTime
            // 
            this._RequiredFieldValidatorToneTime.ControlToValidate = this._MaskedTextBoxToneTime;
            resources.ApplyResources(this._RequiredFieldValidatorToneTime, "_RequiredFieldValidatorToneTime");
            // 
            // _RequiredFieldValidatorTextColumn
            // 
            this._RequiredFieldValidatorTextColumn.ControlToValidate = this._MaskedTextBoxColumnPosition;
            resources.ApplyResources(this._RequiredFieldValidatorTextColumn, "_RequiredFieldValidatorTextColumn");
            // 
            // _RangeValidatorDuration
            // 
            this._RangeValidatorDuration.ControlToValidate = this._MaskedTextBoxTempTime;
            resources.ApplyResources(this._RangeValidatorDuration, "_RangeValidatorDuration");
            this._RangeValidatorDuration.MaximumValue = "31";
            this._RangeValidatorDuration.MinimumValue = "1";
            // 
            // _RangeValidatorToneTime
            // 
            this._RangeValidatorToneTime.ControlToValidate = this._MaskedTextBoxToneTime;
            resources.ApplyResources(this._RangeValidatorToneTime, "_RangeValidatorToneTime");
            this._RangeValidatorToneTime.MaximumValue = "31";
            this._RangeValidatorToneTime.MinimumValue = "0";
            // 
            // _RangeValidatorTextColumn
            // 
            this._RangeValidatorTextColumn.ControlToValidate = this._MaskedTextBoxColumnPosition;
            resources.ApplyResources(this._RangeValidatorTextColumn, "_RangeValidatorTextColumn");
            this._RangeValidatorTextColumn.MaximumValue = "15";
            this._RangeValidatorTextColumn.MinimumValue = "0";
            // 
            // ActionLcdWriteText
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "ActionLcdWriteText";
            this.ShowExecuteButton = true;
            this._GroupBoxCommand.ResumeLayout(false);
            this._GroupBoxCommand.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorDuration)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorToneTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorTextColumn)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorDuration)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorToneTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorTextColumn)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TextBox _TextBoxOutputText;
        private System.Windows.Forms.Label _LabelDisplayText;
        private System.Windows.Forms.Label _LabelTextPosition;
        private System.Windows.Forms.CheckBox _CheckBoxRow;
        private System.Windows.Forms.Label _LabelToneTime;
        private System.Windows.Forms.ComboBox _ComboBoxTone;
        private System.Windows.Forms.Label _LabelTone;
        private System.Windows.Forms.Label _LabelTempTime;
        private System.Windows.Forms.RadioButton _RadioButtonPermanent;
        private System.Windows.Forms.RadioButton _RadioButtonTemporary;
        private System.Windows.Forms.MaskedTextBox _MaskedTextBoxTempTime;
        private System.Windows.Forms.MaskedTextBox _MaskedTextBoxColumnPosition;
        private System.Windows.Forms.MaskedTextBox _MaskedTextBoxToneTime;
        private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorDuration;
        private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorToneTime;
        private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorTextColumn;
        private TelmeVan.CustomValidation.RangeValidator _RangeValidatorDuration;
        private TelmeVan.CustomValidation.RangeValidator _RangeValidatorToneTime;
        private TelmeVan.CustomValidation.RangeValidator _RangeValidatorTextColumn;
    }
}
