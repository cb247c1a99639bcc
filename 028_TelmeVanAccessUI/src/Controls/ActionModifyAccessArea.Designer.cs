namespace TelmeVan.AccessUI.Controls
{
    using System.ComponentModel;
    using System.Windows.Forms;
    using TelmeVan.CustomValidation;

    public partial class ActionModifyAccessArea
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
                new ComponentResourceManager(typeof(ActionModifyAccessArea));
            this._LabelOccupancyCount = new Label();
            this._MaskedTextBoxOccupancyCount = new MaskedTextBox();
            this._RequiredFieldValidatorOccupancy = new RequiredFieldValidator();
            this._RangeValidatorOccupancy = new RangeValidator();
            this._GroupBoxCommand.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOccupancy)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOccupancy)).BeginInit();
            this.SuspendLayout();
            // 
            // _GroupBoxCommand
            // 
            this._GroupBoxCommand.Controls.Add(this._MaskedTextBoxOccupancyCount);
            this._GroupBoxCommand.Controls.Add(this._LabelOccupancyCount);
            this._GroupBoxCommand.Controls.SetChildIndex(this._ComboBoxLookup, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelOccupancyCount, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._MaskedTextBoxOccupancyCount, 0);
            // 
            // _ButtonExecute
            // 
            resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
            // 
            // _LabelOccupancyCount
            // 
            resources.ApplyResources(this._LabelOccupancyCount, "_LabelOccupancyCount");
            this._LabelOccupancyCount.Name = "_LabelOccupancyCount";
            // 
            // _MaskedTextBoxOccupancyCount
            // 
            this._MaskedTextBoxOccupancyCount.AllowPromptAsInput = false;
            this._MaskedTextBoxOccupancyCount.AsciiOnly = true;
            this._MaskedTextBoxOccupancyCount.BeepOnError = true;
            this._MaskedTextBoxOccupancyCount.HidePromptOnLeave = true;
            resources.ApplyResources(this._MaskedTextBoxOccupancyCount, "_MaskedTextBoxOccupancyCount");
            this._MaskedTextBoxOccupancyCount.Name = "_MaskedTextBoxOccupancyCount";
            this._ToolTip.SetToolTip(this._MaskedTextBoxOccupancyCount, resources.GetString("_MaskedTextBoxOccupancyCount.ToolTip"));
            this._MaskedTextBoxOccupancyCount.ValidatingType = typeof(int);
            // 
            // _RequiredFieldValidatorOccupancy
            // 
            this._RequiredFieldValidatorOccupancy.ControlToValidate = this._MaskedTextBoxOccupancyCount;
            resources.ApplyResources(this._RequiredFieldValidatorOccupancy, "_RequiredFieldValidatorOccupancy");
            // 
            // _RangeValidatorOccupancy
            // 
            this._RangeValidatorOccupancy.ControlToValidate = this._MaskedTextBoxOccupancyCount;
            resources.ApplyResources(this._RangeValidatorOccupancy, "_RangeValidatorOccupancy");
            this._RangeValidatorOccupancy.MaximumValue = "2147483647";
            this._RangeValidatorOccupancy.MinimumValue = "0";
            this._RangeValidatorOccupancy.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // ActionModifyAccessArea
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "ActionModifyAccessArea";
            this._GroupBoxCommand.ResumeLayout(false);
            this._GroupBoxCommand.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorOccupancy)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorOccupancy)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        private Label _LabelOccupancyCount;
        private MaskedTextBox _MaskedTextBoxOccupancyCount;
        private RequiredFieldValidator _RequiredFieldValidatorOccupancy;
        private RangeValidator _RangeValidatorOccupancy;
    }
}
