namespace TelmeVan.AccessUI
{
    partial class FirmwareDialog
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _FirmwareEventClient.ServicesBecameAvailable -= new System.EventHandler(_FirmwareEventClient_ServicesBecameAvailable);
                _FirmwareEventClient.ServicesBecameUnavailable -= new System.EventHandler(_FirmwareEventClient_ServicesBecameUnavailable);
                if (_AccessObject is SCP)
                {
                    UnregisterForScpStatus();
                }
                else
                {
                    UnregisterForSioTransactions();
                }

                if (components != null)
                {
                    components.Dispose();
                }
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FirmwareDialog));
            this._LabelInstructions = new System.Windows.Forms.Label();
            this._LabelImage = new System.Windows.Forms.Label();
            this._GroupBoxFirmwareDownload = new System.Windows.Forms.GroupBox();
            this._LabelComputerName = new System.Windows.Forms.Label();
            this._LabelDownloadInstruction = new System.Windows.Forms.Label();
            this._ButtonDownloadFirmware = new System.Windows.Forms.Button();
            this._ButtonBrowse = new System.Windows.Forms.Button();
            this._TextBoxFileName = new System.Windows.Forms.TextBox();
            this._LabelFileName = new System.Windows.Forms.Label();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._ButtonResetPanel = new System.Windows.Forms.Button();
            this._radioButtonDisableServiceLogging = new System.Windows.Forms.RadioButton();
            this._buttonToggleLogging = new System.Windows.Forms.Button();
            this._radioButtonEnableServiceLogging = new System.Windows.Forms.RadioButton();
            this._groupBoxServiceLogging = new System.Windows.Forms.GroupBox();
            this._errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this._GroupBoxFirmwareDownload.SuspendLayout();
            this._groupBoxServiceLogging.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // _ButtonClose
            // 
            resources.ApplyResources(this._ButtonClose, "_ButtonClose");
            this._helpProvider.SetHelpKeyword(this._ButtonClose, ((string)(resources.GetObject("_ButtonClose.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._ButtonClose, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonClose.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonClose, ((bool)(resources.GetObject("_ButtonClose.ShowHelp"))));
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, ((string)(resources.GetObject("_LabelInstructions.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this._LabelInstructions.Name = "_LabelInstructions";
            this._helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            // 
            // _LabelImage
            // 
            this._helpProvider.SetHelpKeyword(this._LabelImage, ((string)(resources.GetObject("_LabelImage.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            this._LabelImage.Name = "_LabelImage";
            this._helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            // 
            // _GroupBoxFirmwareDownload
            // 
            resources.ApplyResources(this._GroupBoxFirmwareDownload, "_GroupBoxFirmwareDownload");
            this._GroupBoxFirmwareDownload.Controls.Add(this._LabelComputerName);
            this._GroupBoxFirmwareDownload.Controls.Add(this._LabelDownloadInstruction);
            this._GroupBoxFirmwareDownload.Controls.Add(this._ButtonDownloadFirmware);
            this._GroupBoxFirmwareDownload.Controls.Add(this._ButtonBrowse);
            this._GroupBoxFirmwareDownload.Controls.Add(this._TextBoxFileName);
            this._GroupBoxFirmwareDownload.Controls.Add(this._LabelFileName);
            this._helpProvider.SetHelpKeyword(this._GroupBoxFirmwareDownload, ((string)(resources.GetObject("_GroupBoxFirmwareDownload.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._GroupBoxFirmwareDownload, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_GroupBoxFirmwareDownload.HelpNavigator"))));
            this._GroupBoxFirmwareDownload.Name = "_GroupBoxFirmwareDownload";
            this._helpProvider.SetShowHelp(this._GroupBoxFirmwareDownload, ((bool)(resources.GetObject("_GroupBoxFirmwareDownload.ShowHelp"))));
            this._GroupBoxFirmwareDownload.TabStop = false;
            // 
            // _LabelComputerName
            // 
            this._LabelComputerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this._LabelComputerName, "_LabelComputerName");
            this._helpProvider.SetHelpKeyword(this._LabelComputerName, ((string)(resources.GetObject("_LabelComputerName.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelComputerName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelComputerName.HelpNavigator"))));
            this._LabelComputerName.Name = "_LabelComputerName";
            this._helpProvider.SetShowHelp(this._LabelComputerName, ((bool)(resources.GetObject("_LabelComputerName.ShowHelp"))));
            // 
            // _LabelDownloadInstruction
            // 
            resources.ApplyResources(this._LabelDownloadInstruction, "_LabelDownloadInstruction");
            this._helpProvider.SetHelpKeyword(this._LabelDownloadInstruction, ((string)(resources.GetObject("_LabelDownloadInstruction.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelDownloadInstruction, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDownloadInstruction.HelpNavigator"))));
            this._LabelDownloadInstruction.Name = "_LabelDownloadInstruction";
            this._helpProvider.SetShowHelp(this._LabelDownloadInstruction, ((bool)(resources.GetObject("_LabelDownloadInstruction.ShowHelp"))));
            // 
            // _ButtonDownloadFirmware
            // 
            resources.ApplyResources(this._ButtonDownloadFirmware, "_ButtonDownloadFirmware");
            this._helpProvider.SetHelpKeyword(this._ButtonDownloadFirmware, ((string)(resources.GetObject("_ButtonDownloadFirmware.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._ButtonDownloadFirmware, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonDownloadFirmware.HelpNavigator"))));
            this._ButtonDownloadFirmware.Name = "_ButtonDownloadFirmware";
            this._helpProvider.SetShowHelp(this._ButtonDownloadFirmware, ((bool)(resources.GetObject("_ButtonDownloadFirmware.ShowHelp"))));
            this._ButtonDownloadFirmware.UseVisualStyleBackColor = true;
            this._ButtonDownloadFirmware.Click += new System.EventHandler(this._ButtonDownloadFirmware_Click);
            // 
            // _ButtonBrowse
            // 
            resources.ApplyResources(this._ButtonBrowse, "_ButtonBrowse");
            this._helpProvider.SetHelpKeyword(this._ButtonBrowse, ((string)(resources.GetObject("_ButtonBrowse.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._ButtonBrowse, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonBrowse.HelpNavigator"))));
            this._ButtonBrowse.Name = "_ButtonBrowse";
            this._helpProvider.SetShowHelp(this._ButtonBrowse, ((bool)(resources.GetObject("_ButtonBrowse.ShowHelp"))));
            this._ButtonBrowse.UseVisualStyleBackColor = true;
            this._ButtonBrowse.Click += new System.EventHandler(this._ButtonBrowse_Click);
            // 
            // _TextBoxFileName
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxFileName, ((string)(resources.GetObject("_TextBoxFileName.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._TextBoxFileName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxFileName.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxFileName, "_TextBoxFileName");
            this._TextBoxFileName.Name = "_TextBoxFileName";
            this._helpProvider.SetShowHelp(this._TextBoxFileName, ((bool)(resources.GetObject("_TextBoxFileName.ShowHelp"))));
            // 
            // _LabelFileName
            // 
            this._helpProvider.SetHelpKeyword(this._LabelFileName, ((string)(resources.GetObject("_LabelFileName.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelFileName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFileName.HelpNavigator"))));
            resources.ApplyResources(this._LabelFileName, "_LabelFileName");
            this._LabelFileName.Name = "_LabelFileName";
            this._helpProvider.SetShowHelp(this._LabelFileName, ((bool)(resources.GetObject("_LabelFileName.ShowHelp"))));
            // 
            // _ButtonResetPanel
            // 
            resources.ApplyResources(this._ButtonResetPanel, "_ButtonResetPanel");
            this._ButtonResetPanel.Name = "_ButtonResetPanel";
            this._helpProvider.SetShowHelp(this._ButtonResetPanel, ((bool)(resources.GetObject("_ButtonResetPanel.ShowHelp"))));
            this._ButtonResetPanel.Click += new System.EventHandler(this._ButtonResetPanel_Click);
            // 
            // _radioButtonDisableServiceLogging
            // 
            resources.ApplyResources(this._radioButtonDisableServiceLogging, "_radioButtonDisableServiceLogging");
            this._radioButtonDisableServiceLogging.Name = "_radioButtonDisableServiceLogging";
            this._helpProvider.SetShowHelp(this._radioButtonDisableServiceLogging, ((bool)(resources.GetObject("_radioButtonDisableServiceLogging.ShowHelp"))));
            this._radioButtonDisableServiceLogging.UseVisualStyleBackColor = true;
            // 
            // _buttonToggleLogging
            // 
            resources.ApplyResources(this._buttonToggleLogging, "_buttonToggleLogging");
            this._buttonToggleLogging.Name = "_buttonToggleLogging";
            this._helpProvider.SetShowHelp(this._buttonToggleLogging, ((bool)(resources.GetObject("_buttonToggleLogging.ShowHelp"))));
            this._buttonToggleLogging.Click += new System.EventHandler(this._buttonToggleLogging_Click);
            // 
            // _radioButtonEnableServiceLogging
            // 
            resources.ApplyResources(this._radioButtonEnableServiceLogging, "_radioButtonEnableServiceLogging");
            this._radioButtonEnableServiceLogging.Checked = true;
            this._radioButtonEnableServiceLogging.Name = "_radioButtonEnableServiceLogging";
            this._radioButtonEnableServiceLogging.TabStop = true;
            this._radioButtonEnableServiceLogging.UseVisualStyleBackColor = true;
            // 
            // _groupBoxServiceLogging
            // 
            this._groupBoxServiceLogging.Controls.Add(this._radioButtonEnableServiceLogging);
            this._groupBoxServiceLogging.Controls.Add(this._buttonToggleLogging);
            this._groupBoxServiceLogging.Controls.Add(this._radioButtonDisableServiceLogging);
            resources.ApplyResources(this._groupBoxServiceLogging, "_groupBoxServiceLogging");
            this._groupBoxServiceLogging.Name = "_groupBoxServiceLogging";
            this._groupBoxServiceLogging.TabStop = false;
            // 
            // _errorProvider
            // 
            this._errorProvider.ContainerControl = this;
            // 
            // FirmwareDialog
            // 
            this.AcceptButton = this._ButtonClose;
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this._groupBoxServiceLogging);
            this.Controls.Add(this._ButtonResetPanel);
            this.Controls.Add(this._GroupBoxFirmwareDownload);
            this.Controls.Add(this._LabelInstructions);
            this.Controls.Add(this._LabelImage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FirmwareDialog";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this.Load += new System.EventHandler(this.FirmwareDialog_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FirmwareDialog_FormClosing);
            this.Controls.SetChildIndex(this._LabelImage, 0);
            this.Controls.SetChildIndex(this._LabelInstructions, 0);
            this.Controls.SetChildIndex(this._ButtonClose, 0);
            this.Controls.SetChildIndex(this._GroupBoxFirmwareDownload, 0);
            this.Controls.SetChildIndex(this._ButtonResetPanel, 0);
            this.Controls.SetChildIndex(this._groupBoxServiceLogging, 0);
            this._GroupBoxFirmwareDownload.ResumeLayout(false);
            this._GroupBoxFirmwareDownload.PerformLayout();
            this._groupBoxServiceLogging.ResumeLayout(false);
            this._groupBoxServiceLogging.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._errorProvider)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Label _LabelInstructions;
        private System.Windows.Forms.Label _LabelImage;
        private System.Windows.Forms.GroupBox _GroupBoxFirmwareDownload;
        private System.Windows.Forms.Button _ButtonBrowse;
        private System.Windows.Forms.TextBox _TextBoxFileName;
        private System.Windows.Forms.Label _LabelFileName;
        private System.Windows.Forms.Button _ButtonDownloadFirmware;
        private System.Windows.Forms.Label _LabelDownloadInstruction;
        private System.Windows.Forms.Label _LabelComputerName;
        private System.Windows.Forms.HelpProvider _helpProvider;
        private System.Windows.Forms.Button _ButtonResetPanel;
        private System.Windows.Forms.RadioButton _radioButtonEnableServiceLogging;
        private System.Windows.Forms.RadioButton _radioButtonDisableServiceLogging;
        private System.Windows.Forms.Button _buttonToggleLogging;
        private System.Windows.Forms.GroupBox _groupBoxServiceLogging;
        private System.Windows.Forms.ErrorProvider _errorProvider;
        private System.Windows.Forms.ImageList _MasterImageList;
    }
}
