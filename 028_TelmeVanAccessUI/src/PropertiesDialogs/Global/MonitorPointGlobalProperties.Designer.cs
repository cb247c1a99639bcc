namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    partial class MonitorPointGlobalProperties
    {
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
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._helpProvider.SetHelpKeyword(this._TabControlProperties, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._TabControlProperties, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._TabControlProperties, true);
            // 
            // _TabPageMain
            // 
            this._helpProvider.SetHelpKeyword(this._TabPageMain, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._TabPageMain, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._TabPageMain, true);
            // 
            // _TextBoxDescription
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxDescription, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._TextBoxDescription, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._TextBoxDescription, true);
            // 
            // _TextBoxName
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxName, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._TextBoxName, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._TextBoxName, true);
            // 
            // _LabelImage
            // 
            this._helpProvider.SetHelpKeyword(this._LabelImage, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._LabelImage, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._LabelImage, true);
            // 
            // _LabelInstructions
            // 
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._LabelInstructions, true);
            this._LabelInstructions.Text = "Enter the information for this group of Monitor Points.";
            // 
            // _ButtonCancel
            // 
            this._helpProvider.SetHelpKeyword(this._ButtonCancel, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._ButtonCancel, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._ButtonCancel, true);
            // 
            // _ButtonOK
            // 
            this._helpProvider.SetHelpKeyword(this._ButtonOK, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._ButtonOK, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._ButtonOK, true);
            // 
            // _LabelDescription
            // 
            this._helpProvider.SetHelpKeyword(this._LabelDescription, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._LabelDescription, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._LabelDescription, true);
            // 
            // _LabelName
            // 
            this._helpProvider.SetHelpKeyword(this._LabelName, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this._LabelName, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._LabelName, true);
            // 
            // MonitorPointGlobalProperties
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 519);
            this._helpProvider.SetHelpKeyword(this, "HWConfig_MPGGlobalsOverview.htm ");
            this._helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = "MonitorPointGlobalProperties";
            this._helpProvider.SetShowHelp(this, true);
            this.Text = "MonitorPointGlobalProperties";
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.HelpProvider _helpProvider;
    }
}
