using System.Windows.Forms;

namespace TelmeVan.AccessUI.PropertiesDialogs
{
    partial class RalvariaReaderProperties
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RalvariaReaderProperties));
            this._groupBoxPrimaryReaderConfig = new System.Windows.Forms.GroupBox();
            this._comboBoxPrimaryReaderConfig = new System.Windows.Forms.ComboBox();
            this._labelPrimaryReaderConfig = new System.Windows.Forms.Label();
            this._groupBoxAreas = new System.Windows.Forms.GroupBox();
            this._comboBoxAreaTo = new System.Windows.Forms.ComboBox();
            this._comboBoxAreaIn = new System.Windows.Forms.ComboBox();
            this._labelAreaTo = new System.Windows.Forms.Label();
            this._labelAreaIn = new System.Windows.Forms.Label();
            this._groupBoxPairedReaderConfig = new System.Windows.Forms.GroupBox();
            this._textBoxPairedReaderDesc = new System.Windows.Forms.TextBox();
            this._labelPairedReaderDesc = new System.Windows.Forms.Label();
            this._textBoxPairedReaderName = new System.Windows.Forms.TextBox();
            this._labelPairedReaderName = new System.Windows.Forms.Label();
            this._labelMusterStationIndex = new System.Windows.Forms.Label();
            this._customValidatorAreas = new TelmeVan.CustomValidation.CustomValidator();
            this._customPairedReaderName = new TelmeVan.CustomValidation.CustomValidator();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this._groupBoxPrimaryReaderConfig.SuspendLayout();
            this._groupBoxAreas.SuspendLayout();
            this._groupBoxPairedReaderConfig.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAreas)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customPairedReaderName)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._TabControlProperties.Size = new System.Drawing.Size(506, 363);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._labelMusterStationIndex);
            this._TabPageMain.Controls.Add(this._groupBoxPairedReaderConfig);
            this._TabPageMain.Controls.Add(this._groupBoxAreas);
            this._TabPageMain.Controls.Add(this._groupBoxPrimaryReaderConfig);
            this._TabPageMain.Size = new System.Drawing.Size(498, 337);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupBoxPrimaryReaderConfig, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupBoxAreas, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupBoxPairedReaderConfig, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelMusterStationIndex, 0);
            // 
            // _LabelInstructions
            // 
            this._LabelInstructions.Text = "Enter the information for the Ralvaria Reader.";
            // 
            // _ButtonCancel
            // 
            this._ButtonCancel.Location = new System.Drawing.Point(425, 416);
            // 
            // _ButtonOK
            // 
            this._ButtonOK.Location = new System.Drawing.Point(329, 416);
            // 
            // _checkSetDefault
            // 
            this._checkSetDefault.Location = new System.Drawing.Point(7, 421);
            // 
            // _tabPagePermissions
            // 
            this._tabPagePermissions.Size = new System.Drawing.Size(498, 337);
            // 
            // _groupBoxPrimaryReaderConfig
            // 
            this._groupBoxPrimaryReaderConfig.Controls.Add(this._comboBoxPrimaryReaderConfig);
            this._groupBoxPrimaryReaderConfig.Controls.Add(this._labelPrimaryReaderConfig);
            this._groupBoxPrimaryReaderConfig.Location = new System.Drawing.Point(11, 82);
            this._groupBoxPrimaryReaderConfig.Name = "_groupBoxPrimaryReaderConfig";
            this._groupBoxPrimaryReaderConfig.Size = new System.Drawing.Size(471, 49);
            this._groupBoxPrimaryReaderConfig.TabIndex = 4;
            this._groupBoxPrimaryReaderConfig.TabStop = false;
            this._groupBoxPrimaryReaderConfig.Text = "Primary Reader Configuration";
            // 
            // _comboBoxPrimaryReaderConfig
            // 
            this._comboBoxPrimaryReaderConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxPrimaryReaderConfig.FormattingEnabled = true;
            this._comboBoxPrimaryReaderConfig.Items.AddRange(new object[] {
            "Mustering and Verification Only",
            "Entry Reader + Mustering and Verification",
            "Exit Reader + Mustering and Verification"});
            this._comboBoxPrimaryReaderConfig.Location = new System.Drawing.Point(86, 16);
            this._comboBoxPrimaryReaderConfig.Name = "_comboBoxPrimaryReaderConfig";
            this._comboBoxPrimaryReaderConfig.Size = new System.Drawing.Size(224, 21);
            this._comboBoxPrimaryReaderConfig.TabIndex = 3;
            this._comboBoxPrimaryReaderConfig.SelectedIndexChanged += new System.EventHandler(this._comboBoxPrimaryReaderConfig_SelectedIndexChanged);
            // 
            // _labelPrimaryReaderConfig
            // 
            this._labelPrimaryReaderConfig.AutoSize = true;
            this._labelPrimaryReaderConfig.Location = new System.Drawing.Point(6, 16);
            this._labelPrimaryReaderConfig.Name = "_labelPrimaryReaderConfig";
            this._labelPrimaryReaderConfig.Size = new System.Drawing.Size(72, 13);
            this._labelPrimaryReaderConfig.TabIndex = 1;
            this._labelPrimaryReaderConfig.Text = "Configuration:";
            // 
            // _groupBoxAreas
            // 
            this._groupBoxAreas.Controls.Add(this._comboBoxAreaTo);
            this._groupBoxAreas.Controls.Add(this._comboBoxAreaIn);
            this._groupBoxAreas.Controls.Add(this._labelAreaTo);
            this._groupBoxAreas.Controls.Add(this._labelAreaIn);
            this._groupBoxAreas.Location = new System.Drawing.Point(11, 137);
            this._groupBoxAreas.Name = "_groupBoxAreas";
            this._groupBoxAreas.Size = new System.Drawing.Size(471, 84);
            this._groupBoxAreas.TabIndex = 5;
            this._groupBoxAreas.TabStop = false;
            this._groupBoxAreas.Text = "Areas";
            // 
            // _comboBoxAreaTo
            // 
            this._comboBoxAreaTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxAreaTo.FormattingEnabled = true;
            this._comboBoxAreaTo.Location = new System.Drawing.Point(85, 46);
            this._comboBoxAreaTo.Name = "_comboBoxAreaTo";
            this._comboBoxAreaTo.Size = new System.Drawing.Size(280, 21);
            this._comboBoxAreaTo.TabIndex = 3;
            // 
            // _comboBoxAreaIn
            // 
            this._comboBoxAreaIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxAreaIn.FormattingEnabled = true;
            this._comboBoxAreaIn.Location = new System.Drawing.Point(85, 17);
            this._comboBoxAreaIn.Name = "_comboBoxAreaIn";
            this._comboBoxAreaIn.Size = new System.Drawing.Size(280, 21);
            this._comboBoxAreaIn.TabIndex = 2;
            // 
            // _labelAreaTo
            // 
            this._labelAreaTo.AutoSize = true;
            this._labelAreaTo.Location = new System.Drawing.Point(6, 46);
            this._labelAreaTo.Name = "_labelAreaTo";
            this._labelAreaTo.Size = new System.Drawing.Size(48, 13);
            this._labelAreaTo.TabIndex = 1;
            this._labelAreaTo.Text = "Area To:";
            // 
            // _labelAreaIn
            // 
            this._labelAreaIn.AutoSize = true;
            this._labelAreaIn.Location = new System.Drawing.Point(6, 17);
            this._labelAreaIn.Name = "_labelAreaIn";
            this._labelAreaIn.Size = new System.Drawing.Size(44, 13);
            this._labelAreaIn.TabIndex = 0;
            this._labelAreaIn.Text = "Area In:";
            // 
            // _groupBoxPairedReaderConfig
            // 
            this._groupBoxPairedReaderConfig.Controls.Add(this._textBoxPairedReaderDesc);
            this._groupBoxPairedReaderConfig.Controls.Add(this._labelPairedReaderDesc);
            this._groupBoxPairedReaderConfig.Controls.Add(this._textBoxPairedReaderName);
            this._groupBoxPairedReaderConfig.Controls.Add(this._labelPairedReaderName);
            this._groupBoxPairedReaderConfig.Location = new System.Drawing.Point(11, 227);
            this._groupBoxPairedReaderConfig.Name = "_groupBoxPairedReaderConfig";
            this._groupBoxPairedReaderConfig.Size = new System.Drawing.Size(471, 98);
            this._groupBoxPairedReaderConfig.TabIndex = 6;
            this._groupBoxPairedReaderConfig.TabStop = false;
            this._groupBoxPairedReaderConfig.Text = "Paired Reader Configuration";
            // 
            // _textBoxPairedReaderDesc
            // 
            this._textBoxPairedReaderDesc.Location = new System.Drawing.Point(85, 45);
            this._textBoxPairedReaderDesc.Multiline = true;
            this._textBoxPairedReaderDesc.Name = "_textBoxPairedReaderDesc";
            this._textBoxPairedReaderDesc.Size = new System.Drawing.Size(280, 40);
            this._textBoxPairedReaderDesc.TabIndex = 8;
            // 
            // _labelPairedReaderDesc
            // 
            this._labelPairedReaderDesc.AutoSize = true;
            this._labelPairedReaderDesc.Location = new System.Drawing.Point(6, 42);
            this._labelPairedReaderDesc.Name = "_labelPairedReaderDesc";
            this._labelPairedReaderDesc.Size = new System.Drawing.Size(63, 13);
            this._labelPairedReaderDesc.TabIndex = 7;
            this._labelPairedReaderDesc.Text = "Description:";
            // 
            // _textBoxPairedReaderName
            // 
            this._textBoxPairedReaderName.Location = new System.Drawing.Point(85, 19);
            this._textBoxPairedReaderName.Name = "_textBoxPairedReaderName";
            this._textBoxPairedReaderName.Size = new System.Drawing.Size(224, 20);
            this._textBoxPairedReaderName.TabIndex = 6;
            // 
            // _labelPairedReaderName
            // 
            this._labelPairedReaderName.AutoSize = true;
            this._labelPairedReaderName.Location = new System.Drawing.Point(6, 16);
            this._labelPairedReaderName.Name = "_labelPairedReaderName";
            this._labelPairedReaderName.Size = new System.Drawing.Size(38, 13);
            this._labelPairedReaderName.TabIndex = 5;
            this._labelPairedReaderName.Text = "Name:";
            // 
            // _labelMusterStationIndex
            // 
            this._labelMusterStationIndex.AutoSize = true;
            this._labelMusterStationIndex.Location = new System.Drawing.Point(352, 16);
            this._labelMusterStationIndex.Name = "_labelMusterStationIndex";
            this._labelMusterStationIndex.Size = new System.Drawing.Size(110, 13);
            this._labelMusterStationIndex.TabIndex = 7;
            this._labelMusterStationIndex.Text = "Muster Station Index: ";
            this._labelMusterStationIndex.Visible = false;
            // 
            // _customValidatorAreas
            // 
            this._customValidatorAreas.ControlToValidate = this._comboBoxAreaTo;
            this._customValidatorAreas.Icon = ((System.Drawing.Icon)(resources.GetObject("_customValidatorAreas.Icon")));
            this._customValidatorAreas.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorAreas_Validating);
            // 
            // _customPairedReaderName
            // 
            this._customPairedReaderName.ControlToValidate = this._textBoxPairedReaderName;
            this._customPairedReaderName.ErrorMessage = "Name is required.";
            this._customPairedReaderName.Icon = ((System.Drawing.Icon)(resources.GetObject("_customPairedReaderName.Icon")));
            this._customPairedReaderName.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customPairedReaderName_Validating);
            // 
            // RalvariaReaderProperties
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(520, 446);
            this.Name = "RalvariaReaderProperties";
            this.Text = "Ralvaria Reader Properties";
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this._groupBoxPrimaryReaderConfig.ResumeLayout(false);
            this._groupBoxPrimaryReaderConfig.PerformLayout();
            this._groupBoxAreas.ResumeLayout(false);
            this._groupBoxAreas.PerformLayout();
            this._groupBoxPairedReaderConfig.ResumeLayout(false);
            this._groupBoxPairedReaderConfig.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAreas)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customPairedReaderName)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private GroupBox _groupBoxPrimaryReaderConfig;
        private ComboBox _comboBoxPrimaryReaderConfig;
        private Label _labelPrimaryReaderConfig;
        private GroupBox _groupBoxPairedReaderConfig;
        private GroupBox _groupBoxAreas;
        private TextBox _textBoxPairedReaderDesc;
        private Label _labelPairedReaderDesc;
        private TextBox _textBoxPairedReaderName;
        private Label _labelPairedReaderName;

        private ComboBox _comboBoxAreaTo;
        private ComboBox _comboBoxAreaIn;
        private Label _labelAreaTo;
        private Label _labelAreaIn;
        private Label _labelMusterStationIndex;
        TelmeVan.CustomValidation.CustomValidator _customValidatorAreas;
        TelmeVan.CustomValidation.CustomValidator _customPairedReaderName;
    }
}
