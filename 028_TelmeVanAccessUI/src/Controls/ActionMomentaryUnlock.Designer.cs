namespace TelmeVan.AccessUI.Controls
{
    using System.ComponentModel;
    using System.Windows.Forms;
    using TelmeVan.CustomValidation;

    partial class ActionMomentaryUnlock
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources =
               new ComponentResourceManager(typeof(ActionMomentaryUnlock));
            this._CheckBoxUseDefaults = new CheckBox();
            this._LabelPreAlarm = new Label();
            this._LabelHeldOpen = new Label();
            this._LabelStrikeTime = new Label();
            this._LabelFloorNumber = new Label();
            this._ComboBoxFloors = new ComboBox();
            this._MaskedTextBoxStrikeTime = new MaskedTextBox();
            this._MaskedTextBoxPreAlarm = new MaskedTextBox();
            this._MaskedTextBoxHeldOpen = new MaskedTextBox();
            this._RequiredFieldValidatorStrikeTime = new RequiredFieldValidator();
            this._RequiredFieldValidatorHeldOpen = new RequiredFieldValidator();
            this._RequiredFieldValidatorPreAlarm = new RequiredFieldValidator();
            this._RangeValidatorStrikeTime = new RangeValidator();
            this._RangeValidatorHeldOpen = new RangeValidator();
            this._RangeValidatorPreAlarm = new RangeValidator();
            this._GroupBoxCommand.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)
                (this._RequiredFieldValidatorStrikeTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RequiredFieldValidatorHeldOpen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RequiredFieldValidatorPreAlarm)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RangeValidatorStrikeTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RangeValidatorHeldOpen)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RangeValidatorPreAlarm)).BeginInit();
            this.SuspendLayout();
            // 
            // _GroupBoxCommand
            // 
            resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
            this._GroupBoxCommand.BackColor = System.Drawing.Color.Transparent;
            this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxHeldOpen);
            this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxPreAlarm);
            this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxStrikeTime);
            this._GroupBoxCommand.Controls.Add(this._ComboBoxFloors);
            this._GroupBoxCommand.Controls.Add(this._LabelPreAlarm);
            this._GroupBoxCommand.Controls.Add(this._LabelHeldOpen);
            this._GroupBoxCommand.Controls.Add(this._LabelStrikeTime);
            this._GroupBoxCommand.Controls.Add(this._LabelFloorNumber);
            this._GroupBoxCommand.Controls.Add(this._CheckBoxUseDefaults);
            this._ToolTip.SetToolTip(this._GroupBoxCommand, resources.GetString("_GroupBoxCommand.ToolTip"));
            this._GroupBoxCommand.Controls.SetChildIndex(this._CheckBoxUseDefaults, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelFloorNumber, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelStrikeTime, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelHeldOpen, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelPreAlarm, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._ComboBoxFloors, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxStrikeTime, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxPreAlarm, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxHeldOpen, 0);
            // 
            // _ButtonExecute
            // 
            resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
            this._ToolTip.SetToolTip(this._ButtonExecute, resources.GetString("_ButtonExecute.ToolTip"));
            // 
            // _CheckBoxUseDefaults
            // 
            resources.ApplyResources(this._CheckBoxUseDefaults, "_CheckBoxUseDefaults");
            this._CheckBoxUseDefaults.Name = "_CheckBoxUseDefaults";
            this._ToolTip.SetToolTip(this._CheckBoxUseDefaults, resources.GetString("_CheckBoxUseDefaults.ToolTip"));
            this._CheckBoxUseDefaults.UseVisualStyleBackColor = true;
            this._CheckBoxUseDefaults.CheckedChanged += new System.EventHandler(this._CheckBoxUseDefaults_CheckedChanged);
            // 
            // _LabelPreAlarm
            // 
            resources.ApplyResources(this._LabelPreAlarm, "_LabelPreAlarm");
            this._LabelPreAlarm.Name = "_LabelPreAlarm";
            this._ToolTip.SetToolTip(this._LabelPreAlarm, resources.GetString("_LabelPreAlarm.ToolTip"));
            // 
            // _LabelHeldOpen
            // 
            resources.ApplyResources(this._LabelHeldOpen, "_LabelHeldOpen");
            this._LabelHeldOpen.Name = "_LabelHeldOpen";
            this._ToolTip.SetToolTip(this._LabelHeldOpen, resources.GetString("_LabelHeldOpen.ToolTip"));
            // 
            // _LabelStrikeTime
            // 
            resources.ApplyResources(this._LabelStrikeTime, "_LabelStrikeTime");
            this._LabelStrikeTime.Name = "_LabelStrikeTime";
            this._ToolTip.SetToolTip(this._LabelStrikeTime, resources.GetString("_LabelStrikeTime.ToolTip"));
            // 
            // _LabelFloorNumber
            // 
            resources.ApplyResources(this._LabelFloorNumber, "_LabelFloorNumber");
            this._LabelFloorNumber.Name = "_LabelFloorNumber";
            this._ToolTip.SetToolTip(this._LabelFloorNumber, resources.GetString("_LabelFloorNumber.ToolTip"));
            // 
            // _ComboBoxFloors
            // 
            resources.ApplyResources(this._ComboBoxFloors, "_ComboBoxFloors");
            this._ComboBoxFloors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxFloors.FormattingEnabled = true;
            this._ComboBoxFloors.Name = "_ComboBoxFloors";
            this._ToolTip.SetToolTip(this._ComboBoxFloors, resources.GetString("_ComboBoxFloors.ToolTip"));
            this._ComboBoxFloors.SelectedIndexChanged += new System.EventHandler(this._ComboBoxFloors_SelectedIndexChanged);
            // 
            // _MaskedTextBoxStrikeTime
            // 
            resources.ApplyResources(this._MaskedTextBoxStrikeTime, "_MaskedTextBoxStrikeTime");
            this._MaskedTextBoxStrikeTime.AllowPromptAsInput = false;
            this._MaskedTextBoxStrikeTime.AsciiOnly = true;
            this._MaskedTextBoxStrikeTime.BeepOnError = true;
            this._MaskedTextBoxStrikeTime.HidePromptOnLeave = true;
            this._MaskedTextBoxStrikeTime.Name = "_MaskedTextBoxStrikeTime";
            this._ToolTip.SetToolTip(this._MaskedTextBoxStrikeTime, resources.GetString("_MaskedTextBoxStrikeTime.ToolTip"));
            // 
            // _MaskedTextBoxPreAlarm
            // 
            resources.ApplyResources(this._MaskedTextBoxPreAlarm, "_MaskedTextBoxPreAlarm");
            this._MaskedTextBoxPreAlarm.AllowPromptAsInput = false;
            this._MaskedTextBoxPreAlarm.AsciiOnly = true;
            this._MaskedTextBoxPreAlarm.BeepOnError = true;
            this._MaskedTextBoxPreAlarm.HidePromptOnLeave = true;
            this._MaskedTextBoxPreAlarm.Name = "_MaskedTextBoxPreAlarm";
            this._ToolTip.SetToolTip(this._MaskedTextBoxPreAlarm, resources.GetString("_MaskedTextBoxPreAlarm.ToolTip"));
            this._MaskedTextBoxPreAlarm.ValidatingType = typeof(int);
            // 
            // _MaskedTextBoxHeldOpen
            // 
            resources.ApplyResources(this._MaskedTextBoxHeldOpen, "_MaskedTextBoxHeldOpen");
            this._MaskedTextBoxHeldOpen.AllowPromptAsInput = false;
            this._MaskedTextBoxHeldOpen.AsciiOnly = true;
            this._MaskedTextBoxHeldOpen.BeepOnError = true;
            this._MaskedTextBoxHeldOpen.HidePromptOnLeave = true;
            this._MaskedTextBoxHeldOpen.Name = "_MaskedTextBoxHeldOpen";
            this._ToolTip.SetToolTip(this._MaskedTextBoxHeldOpen, resources.GetString("_MaskedTextBoxHeldOpen.ToolTip"));
            this._MaskedTextBoxHeldOpen.ValidatingType = typeof(int);
            // 
            // _RequiredFieldValidatorStrikeTime
            // 
            this._RequiredFieldValidatorStrikeTime.ControlToValidate = this._MaskedTextBoxStrikeTime;
            resources.ApplyResources(this._RequiredFieldValidatorStrikeTime, "_RequiredFieldValidatorStrikeTime");
            // 
            // _RequiredFieldValidatorHeldOpen
            // 
            this._RequiredFieldValidatorHeldOpen.ControlToValidate = this._MaskedTextBoxHeldOpen;
            resources.ApplyResources(this._RequiredFieldValidatorHeldOpen, "_RequiredFieldValidatorHeldOpen");
            // 
            // _RequiredFieldValidatorPreAlarm
            // 
            this._RequiredFieldValidatorPreAlarm.ControlToValidate = this._MaskedTextBoxPreAlarm;
            resources.ApplyResources(this._RequiredFieldValidatorPreAlarm, "_RequiredFieldValidatorPreAlarm");
            // 
            // _RangeValidatorStrikeTime
            // 
            this._RangeValidatorStrikeTime.ControlToValidate = this._MaskedTextBoxStrikeTime;
            resources.ApplyResources(this._RangeValidatorStrikeTime, "_RangeValidatorStrikeTime");
            this._RangeValidatorStrikeTime.MaximumValue = "255";
            this._RangeValidatorStrikeTime.MinimumValue = "0";
            this._RangeValidatorStrikeTime.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _RangeValidatorHeldOpen
            // 
            this._RangeValidatorHeldOpen.ControlToValidate = this._MaskedTextBoxHeldOpen;
            resources.ApplyResources(this._RangeValidatorHeldOpen, "_RangeValidatorHeldOpen");
            this._RangeValidatorHeldOpen.MaximumValue = "32767";
            this._RangeValidatorHeldOpen.MinimumValue = "0";
            this._RangeValidatorHeldOpen.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _RangeValidatorPreAlarm
            // 
            this._RangeValidatorPreAlarm.ControlToValidate = this._MaskedTextBoxPreAlarm;
            resources.ApplyResources(this._RangeValidatorPreAlarm, "_RangeValidatorPreAlarm");
            this._RangeValidatorPreAlarm.MaximumValue = "32767";
            this._RangeValidatorPreAlarm.MinimumValue = "0";
            this._RangeValidatorPreAlarm.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // ActionMomentaryUnlock
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "ActionMomentaryUnlock";
            this.ShowExecuteButton = true;
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this._GroupBoxCommand.ResumeLayout(false);
            this._GroupBoxCommand.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)
                (this._RequiredFieldValidatorStrikeTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RequiredFieldValidatorHeldOpen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RequiredFieldValidatorPreAlarm)).EndInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RangeValidatorStrikeTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RangeValidatorHeldOpen)).EndInit();
            ((System.ComponentModel.ISupportInitialize)
                (this._RangeValidatorPreAlarm)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        private CheckBox _CheckBoxUseDefaults;
        private Label _LabelPreAlarm;
        private Label _LabelHeldOpen;
        private Label _LabelStrikeTime;
        private Label _LabelFloorNumber;
        private ComboBox _ComboBoxFloors;
        private MaskedTextBox _MaskedTextBoxStrikeTime;
        private MaskedTextBox _MaskedTextBoxPreAlarm;
        private MaskedTextBox _MaskedTextBoxHeldOpen;
        private RequiredFieldValidator _RequiredFieldValidatorStrikeTime;
        private RequiredFieldValidator _RequiredFieldValidatorHeldOpen;
        private RequiredFieldValidator _RequiredFieldValidatorPreAlarm;
        private RangeValidator _RangeValidatorStrikeTime;
        private RangeValidator _RangeValidatorHeldOpen;
        private RangeValidator _RangeValidatorPreAlarm;
    }
}
