namespace TelmeVan.AccessUI
{
    partial class AddNotesToAlarm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddNotesToAlarm));
            System.Security.SecureString secureString1 = new System.Security.SecureString();
            this._lblIcon = new System.Windows.Forms.Label();
            this._lblDescriptiveText = new System.Windows.Forms.Label();
            this._grpUserAuthentication = new System.Windows.Forms.GroupBox();
            this._txtPassword = new SecurePasswordTextBox.SecureTextBox();
            this._txtUsername = new System.Windows.Forms.TextBox();
            this._lblPassword = new System.Windows.Forms.Label();
            this._lblUsername = new System.Windows.Forms.Label();
            this._optPredefinedResponse = new System.Windows.Forms.RadioButton();
            this._optFreeTypeResponse = new System.Windows.Forms.RadioButton();
            this._lblPredefinedResponse = new System.Windows.Forms.Label();
            this._comboResponses = new System.Windows.Forms.ComboBox();
            this._lblResponseText = new System.Windows.Forms.Label();
            this._txtResponseText = new System.Windows.Forms.TextBox();
            this._cmdOk = new System.Windows.Forms.Button();
            this._cmdCancel = new System.Windows.Forms.Button();
            this.reqUsername = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this.reqResponse = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._lblWarningMessage = new System.Windows.Forms.Label();
            this._grpUserAuthentication.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reqUsername)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.reqResponse)).BeginInit();
            this.SuspendLayout();
            // 
            // _lblIcon
            // 
            resources.ApplyResources(this._lblIcon, "_lblIcon");
            this._lblIcon.Name = "_lblIcon";
            // 
            // _lblDescriptiveText
            // 
            resources.ApplyResources(this._lblDescriptiveText, "_lblDescriptiveText");
            this._lblDescriptiveText.Name = "_lblDescriptiveText";
            // 
            // _grpUserAuthentication
            // 
            resources.ApplyResources(this._grpUserAuthentication, "_grpUserAuthentication");
            this._grpUserAuthentication.Controls.Add(this._txtPassword);
            this._grpUserAuthentication.Controls.Add(this._txtUsername);
            this._grpUserAuthentication.Controls.Add(this._lblPassword);
            this._grpUserAuthentication.Controls.Add(this._lblUsername);
            this._grpUserAuthentication.Name = "_grpUserAuthentication";
            this._grpUserAuthentication.TabStop = false;
            // 
            // _txtPassword
            // 
            resources.ApplyResources(this._txtPassword, "_txtPassword");
            this._txtPassword.Name = "_txtPassword";
            this._txtPassword.SecureText = secureString1;
            // 
            // _txtUsername
            // 
            resources.ApplyResources(this._txtUsername, "_txtUsername");
            this._txtUsername.Name = "_txtUsername";
            // 
            // _lblPassword
            // 
            resources.ApplyResources(this._lblPassword, "_lblPassword");
            this._lblPassword.Name = "_lblPassword";
            // 
            // _lblUsername
            // 
            resources.ApplyResources(this._lblUsername, "_lblUsername");
            this._lblUsername.Name = "_lblUsername";
            // 
            // _optPredefinedResponse
            // 
            resources.ApplyResources(this._optPredefinedResponse, "_optPredefinedResponse");
            this._optPredefinedResponse.Checked = true;
            this._optPredefinedResponse.Name = "_optPredefinedResponse";
            this._optPredefinedResponse.TabStop = true;
            this._optPredefinedResponse.UseVisualStyleBackColor = true;
            this._optPredefinedResponse.CheckedChanged += new System.EventHandler(this._optPredefinedResponse_CheckedChanged);
            // 
            // _optFreeTypeResponse
            // 
            resources.ApplyResources(this._optFreeTypeResponse, "_optFreeTypeResponse");
            this._optFreeTypeResponse.Name = "_optFreeTypeResponse";
            this._optFreeTypeResponse.UseVisualStyleBackColor = true;
            // 
            // _lblPredefinedResponse
            // 
            resources.ApplyResources(this._lblPredefinedResponse, "_lblPredefinedResponse");
            this._lblPredefinedResponse.Name = "_lblPredefinedResponse";
            // 
            // _comboResponses
            // 
            resources.ApplyResources(this._comboResponses, "_comboResponses");
            this._comboResponses.FormattingEnabled = true;
            this._comboResponses.Name = "_comboResponses";
            this._comboResponses.SelectedIndexChanged += new System.EventHandler(this._comboResponses_SelectedIndexChanged);
            this._comboResponses.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.PreventKeyPress);
            // 
            // _lblResponseText
            // 
            resources.ApplyResources(this._lblResponseText, "_lblResponseText");
            this._lblResponseText.Name = "_lblResponseText";
            // 
            // _txtResponseText
            // 
            resources.ApplyResources(this._txtResponseText, "_txtResponseText");
            this._txtResponseText.BackColor = System.Drawing.SystemColors.Window;
            this._txtResponseText.Name = "_txtResponseText";
            this._txtResponseText.ReadOnly = true;
            // 
            // _cmdOk
            // 
            resources.ApplyResources(this._cmdOk, "_cmdOk");
            this._cmdOk.Name = "_cmdOk";
            this._cmdOk.UseVisualStyleBackColor = true;
            this._cmdOk.Click += new System.EventHandler(this._cmdOk_Click);
            // 
            // _cmdCancel
            // 
            resources.ApplyResources(this._cmdCancel, "_cmdCancel");
            this._cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._cmdCancel.Name = "_cmdCancel";
            this._cmdCancel.UseVisualStyleBackColor = true;
            this._cmdCancel.Click += new System.EventHandler(this._cmdCancel_Click);
            // 
            // reqUsername
            // 
            this.reqUsername.ControlToValidate = this._txtUsername;
            resources.ApplyResources(this.reqUsername, "reqUsername");
            // 
            // reqResponse
            // 
            this.reqResponse.ControlToValidate = this._txtResponseText;
            resources.ApplyResources(this.reqResponse, "reqResponse");
            // 
            // _lblWarningMessage
            // 
            resources.ApplyResources(this._lblWarningMessage, "_lblWarningMessage");
            this._lblWarningMessage.ForeColor = System.Drawing.Color.Red;
            this._lblWarningMessage.Name = "_lblWarningMessage";
            // 
            // AddNotesToAlarm
            // 
            this.AcceptButton = this._cmdOk;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._cmdCancel;
            this.Controls.Add(this._lblWarningMessage);
            this.Controls.Add(this._cmdCancel);
            this.Controls.Add(this._cmdOk);
            this.Controls.Add(this._txtResponseText);
            this.Controls.Add(this._lblResponseText);
            this.Controls.Add(this._comboResponses);
            this.Controls.Add(this._lblPredefinedResponse);
            this.Controls.Add(this._optFreeTypeResponse);
            this.Controls.Add(this._optPredefinedResponse);
            this.Controls.Add(this._grpUserAuthentication);
            this.Controls.Add(this._lblDescriptiveText);
            this.Controls.Add(this._lblIcon);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AddNotesToAlarm";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.AddNotesToAlarm_FormClosed);
            this.Load += new System.EventHandler(this.AddNotesToAlarm_Load);
            this._grpUserAuthentication.ResumeLayout(false);
            this._grpUserAuthentication.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reqUsername)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.reqResponse)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label _lblIcon;
        private System.Windows.Forms.Label _lblDescriptiveText;
        private System.Windows.Forms.GroupBox _grpUserAuthentication;
        private System.Windows.Forms.TextBox _txtUsername;
        private System.Windows.Forms.Label _lblPassword;
        private System.Windows.Forms.Label _lblUsername;
        private System.Windows.Forms.RadioButton _optPredefinedResponse;
        private System.Windows.Forms.RadioButton _optFreeTypeResponse;
        private System.Windows.Forms.Label _lblPredefinedResponse;
        private System.Windows.Forms.ComboBox _comboResponses;
        private System.Windows.Forms.Label _lblResponseText;
        private System.Windows.Forms.TextBox _txtResponseText;
        private System.Windows.Forms.Button _cmdOk;
        private System.Windows.Forms.Button _cmdCancel;
        private SecurePasswordTextBox.SecureTextBox _txtPassword;
        private TelmeVan.CustomValidation.RequiredFieldValidator reqUsername;
        private TelmeVan.CustomValidation.RequiredFieldValidator reqResponse;
        private System.Windows.Forms.Label _lblWarningMessage;
    }
}
