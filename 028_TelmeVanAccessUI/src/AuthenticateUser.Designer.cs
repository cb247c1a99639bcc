namespace TelmeVan.AccessUI
{
	partial class AuthenticateUser
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button _cmdCancel;
		private System.Windows.Forms.TextBox _txtUsername;
		private System.Windows.Forms.Label _lblPassword;
		private System.Windows.Forms.Label _lblUsername;
		private System.Windows.Forms.Button _cmdOK;
		private System.Windows.Forms.PictureBox _picRotatingLock;
		private SecurePasswordTextBox.SecureTextBox _txtSecurePassword;
		private TelmeVan.CustomValidation.RequiredFieldValidator reqUsername;
		private System.Windows.Forms.ErrorProvider errAuthentication;
		private System.Windows.Forms.Label _lblRedWarningMsg;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AuthenticateUser));
			System.Security.SecureString secureString1 = new System.Security.SecureString();
			this._cmdCancel = new System.Windows.Forms.Button();
			this._txtUsername = new System.Windows.Forms.TextBox();
			this._lblPassword = new System.Windows.Forms.Label();
			this._lblUsername = new System.Windows.Forms.Label();
			this._cmdOK = new System.Windows.Forms.Button();
			this._picRotatingLock = new System.Windows.Forms.PictureBox();
			this.reqUsername = new TelmeVan.CustomValidation.RequiredFieldValidator();
			this.errAuthentication = new System.Windows.Forms.ErrorProvider(this.components);
			this._lblRedWarningMsg = new System.Windows.Forms.Label();
			this._txtSecurePassword = new SecurePasswordTextBox.SecureTextBox();
			((System.ComponentModel.ISupportInitialize)(this._picRotatingLock)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.reqUsername)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.errAuthentication)).BeginInit();
			this.SuspendLayout();
			// 
			// _cmdCancel
			// 
			this._cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this._cmdCancel, "_cmdCancel");
			this._cmdCancel.Name = "_cmdCancel";
			// 
			// _txtUsername
			// 
			resources.ApplyResources(this._txtUsername, "_txtUsername");
			this._txtUsername.Name = "_txtUsername";
			// 
			// _lblPassword
			// 
			resources.ApplyResources(this._lblPassword, "_lblPassword");
			this._lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this._lblPassword.Name = "_lblPassword";
			// 
			// _lblUsername
			// 
			resources.ApplyResources(this._lblUsername, "_lblUsername");
			this._lblUsername.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this._lblUsername.Name = "_lblUsername";
			// 
			// _cmdOK
			// 
			resources.ApplyResources(this._cmdOK, "_cmdOK");
			this._cmdOK.Name = "_cmdOK";
			this._cmdOK.Click += new System.EventHandler(this._cmdOK_Click);
			// 
			// _picRotatingLock
			// 
			resources.ApplyResources(this._picRotatingLock, "_picRotatingLock");
			this._picRotatingLock.Name = "_picRotatingLock";
			this._picRotatingLock.TabStop = false;
			// 
			// reqUsername
			// 
			this.reqUsername.ControlToValidate = this._txtUsername;
			resources.ApplyResources(this.reqUsername, "reqUsername");
			// 
			// errAuthentication
			// 
			this.errAuthentication.ContainerControl = this;
			// 
			// _lblRedWarningMsg
			// 
			resources.ApplyResources(this._lblRedWarningMsg, "_lblRedWarningMsg");
			this._lblRedWarningMsg.ForeColor = System.Drawing.Color.Red;
			this._lblRedWarningMsg.Name = "_lblRedWarningMsg";
			// 
			// _txtSecurePassword
			// 
			resources.ApplyResources(this._txtSecurePassword, "_txtSecurePassword");
			this._txtSecurePassword.Name = "_txtSecurePassword";
			this._txtSecurePassword.SecureText = secureString1;
			// 
			// AuthenticateUser
			// 
			this.AcceptButton = this._cmdOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this._cmdCancel;
			this.ControlBox = false;
			this.Controls.Add(this._lblRedWarningMsg);
			this.Controls.Add(this._txtSecurePassword);
			this.Controls.Add(this._picRotatingLock);
			this.Controls.Add(this._cmdCancel);
			this.Controls.Add(this._txtUsername);
			this.Controls.Add(this._lblPassword);
			this.Controls.Add(this._lblUsername);
			this.Controls.Add(this._cmdOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "AuthenticateUser";
			((System.ComponentModel.ISupportInitialize)(this._picRotatingLock)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.reqUsername)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.errAuthentication)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
