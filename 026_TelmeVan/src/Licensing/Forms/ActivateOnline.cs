/*
 * Collects a license ID and password in a dialog and activates a product license online, sending
 * LicenseInfoCheck and ActivateLicense requests built from them. The OK handler first checks the
 * two fields, then dispatches on the product chosen at construction. For PremiSysId it either
 * activates or, when an upgrade type was supplied, upgrades; three other products share one
 * subscription path. Each successful path turns the returned registration codes into an activation
 * code with LicenseFile.TCode, records it through LicenseActivationBO, sets DialogResult to OK and
 * closes. UserCode1 and UserCode2 are read from the license file when the form is built and are
 * sent with every request.
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using ConSoft.SOLOServer.Components.ClientServices;
using TelmeVan.Licensing.LicenseFiles;

namespace TelmeVan.Licensing.Forms
{
	/// <summary> 
	/// Summary description for ActivateOnline.
	/// </summary>
	public class ActivateOnline : Form
	{
		/// <summary>
		/// Numeric product IDs sent to the activation server. RackArmorDemo has no case in the OK
		/// handler, so it is used only as the fallback inside ActivatePremiSys.
		/// </summary>
		public enum ProductId
		{
			PremiSysId = 5968,
			RackArmorDemo = 6304,
			PremDashBoard = 6352,
            YOUGetItFirst = 6664,
            PremiSysRestApi = 6688
		}

		/// <summary>
		/// Online Activation server constants - START
		/// </summary>
		const int ONLINE_ACTIVATION_SUCCESS = 0;
		/// <summary>
		/// Values compared with a request's ResultCode, where zero means success. The five nonzero
		/// codes listed here send ActivatePremiSys to the demo fallback; any other code is shown to
		/// the user as a raw number.
		/// </summary>
		const int ONLINE_ACTIVATION_INVALID_OPTION_TYPE = 400;
		const int ONLINE_ACTIVATION_NO_MORE_ACTIVATIONS = 300;
		const int ONLINE_ACTIVATION_INVALID_PRODUCT_ID = 200;
		const int ONLINE_ACTIVATION_UNREGISTERED_CUSTOMER = 150;
		const int ONLINE_ACTIVATION_INVALID_LICENSEID_OR_PWD = 100;
		const int ONLINE_ACTIVATION_INVALID_PARAMETERS = 50;
		/// <summary>
		/// Online Activation server constants - END
		/// </summary>

		private ProductId _productId;
		/// <summary>
		/// Only whether this is set matters here: when it is non-null, a PremiSysId activation goes
		/// to UpgradeLicense instead of ActivatePremiSys.
		/// </summary>
		private LicenseUpgradeType? _upgradeType;
		private LicenseActivationBO _licBo;
		private System.ComponentModel.IContainer components;
		private TextBox _textBoxLicenseID;
		private Label _labelLicenseID;
		private Label _labelPassword;
		private TextBox _textBoxPassword;
		private Button _buttonOK;
		private Button _buttonCancel;

		/// <summary>
		/// These two user codes are sent with each activation request and passed to TCode. The
		/// constructor sets them from the license file's TCSessionCode and CPCompNo.
		/// </summary>
		public int UserCode1 { get; set; }
		public int UserCode2 { get; set; }
		/// <summary>
		/// These hold the registration codes the server returns on success; they stay zero until an
		/// activation path succeeds.
		/// </summary>
		public int RegKey1 { get; set; }
		public int RegKey2 { get; set; }
		public TelmeVanLicense LicenseFile { get; set; }

		#region constructor

		/// <summary>
		/// The user codes are read from licenseFile at once, so licenseFile must not be null.
		/// InitializeComponent runs first so that the controls exist before any handler can use
		/// them.
		/// </summary>
		public ActivateOnline(TelmeVanLicense licenseFile, ProductId productId)
		{
			InitializeComponent();
			LicenseFile = licenseFile;
			UserCode1 = LicenseFile.TCSessionCode;
			UserCode2 = LicenseFile.CPCompNo;
			RegKey1 = 0;
			RegKey2 = 0;
			_productId = productId;
			_licBo = new LicenseActivationBO();
		}

		/// <summary>
		/// The upgrade constructor always targets PremiSysId, and setting _upgradeType makes the OK
		/// button call UpgradeLicense.
		/// </summary>
		public ActivateOnline(TelmeVanLicense licenseFile, LicenseUpgradeType upgradeType)
			: this(licenseFile, ProductId.PremiSysId)
		{
			_upgradeType = upgradeType;
		}
		#endregion

		#region event handlers

		/// <summary>
		/// Exceptions from any activation path, such as a failed server request, go to the
		/// application's exception handler and are reported as a communications failure. The
		/// finally block resets the cursor however the handler exits.
		/// </summary>
		void _buttonOK_Click(object sender, EventArgs e)
		{
			try
			{
				int licenseId;
				// Because of short-circuiting, the password is checked only after the ID parses,
				// so at most one error box appears.
				if (!ValidateLicenseIdIsValidInt(out licenseId)
					|| !ValidatePasswordWasEntered())
				{
					return;
				}

				// Only four product IDs have a case here; any other value leaves the dialog open
				// with no message.
				switch (_productId)
				{
					case ActivateOnline.ProductId.PremiSysId:
						if (_upgradeType != null)
						{
							UpgradeLicense(licenseId);
						}
						else
						{
							ActivatePremiSys(licenseId);
						}
						break;
					case ActivateOnline.ProductId.PremDashBoard:
						ActivateDashboard(licenseId);
						break;
                    case ActivateOnline.ProductId.YOUGetItFirst:
                        ActivateYOUGetItFirst(licenseId);
                        break;
                    case ActivateOnline.ProductId.PremiSysRestApi:
                        ActivatePremiSysRestApi(licenseId);
                        break;
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(TelmeVanResources.Activation_Error___Please_make_sure_you_have_a_valid_Internet_connection_, TelmeVanResources.Communications_Failure);
			}
			finally
			{
				Cursor.Current = Cursors.Default;
			}
		}
		#endregion

		#region validation
		bool ValidateLicenseIdIsValidInt(out int licenseId)
		{
			// Spaces are trimmed before parsing, so " 123 " is accepted; non-numeric text, or a
			// number outside the int range, fails.
			if (!int.TryParse(_textBoxLicenseID.Text.Trim(), out licenseId))
			{
                MessageBox.Show(TelmeVanResources.Please_enter_a_valid_license_id_, TelmeVanResources.Invalid_License_Id,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
			return true;
		}

		bool ValidatePasswordWasEntered()
		{
			// Only empty text is rejected, so a password made of spaces passes and is sent as
			// typed.
			if (string.IsNullOrEmpty(_textBoxPassword.Text))
			{
                MessageBox.Show(TelmeVanResources.Please_enter_a_valid_password_, TelmeVanResources.Invalid_Password,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
			return true;
		}
		#endregion

		#region helpers

		/// <summary>
		/// A preliminary info check supplies the product option, which is tested against a door
		/// limit before any activation request is sent.
		/// </summary>
		void ActivatePremiSys(int licenseId)
		{
			var licenseInfoCheck = new LicenseInfoCheck(licenseId,
				_textBoxPassword.Text,
				(int)ProductId.PremiSysId);

			// If LicenseActivationBO reports the limit exceeded, the method returns here without
			// activating.
			if (LicenseActivationBO.DoorLimitExceedLicense(licenseInfoCheck.ProdOptionID)) return;

			var activateLicense = new ActivateLicense(licenseId,
				_textBoxPassword.Text,
				(int)ProductId.PremiSysId,
				UserCode1,
				UserCode2,
				0, //Old reg code 1
				false //not a ccp upgrade
				);

			if (activateLicense.ResultCode != ONLINE_ACTIVATION_SUCCESS)
			{
				// The five input and product errors are not shown to the user. Instead, the same
				// credentials are retried as a RackArmorDemo license, so a demo ID and password
				// still activate from this dialog.
				switch (activateLicense.ResultCode)
				{
					case ONLINE_ACTIVATION_NO_MORE_ACTIVATIONS:
						MessageBox.Show(string.Format(TelmeVanResources.Activation_Error_No_more_available, activateLicense.ResultCode.ToString()), TelmeVanResources.Activation_Failure);
						break;

					case ONLINE_ACTIVATION_UNREGISTERED_CUSTOMER:
					case ONLINE_ACTIVATION_INVALID_LICENSEID_OR_PWD:
					case ONLINE_ACTIVATION_INVALID_PARAMETERS:
					case ONLINE_ACTIVATION_INVALID_PRODUCT_ID:
					case ONLINE_ACTIVATION_INVALID_OPTION_TYPE:
            //do one last attempt to check for valid premisys demo license
						ActivateRackArmorDemo(licenseId);
						break;

					default:
                        MessageBox.Show(string.Format(TelmeVanResources.Activation_Error___0_, activateLicense.ResultCode.ToString()), TelmeVanResources.Activation_Failure);
						break;
				}
			}
			else
			{
				RegKey1 = activateLicense.RegCode1;
				RegKey2 = activateLicense.RegCode2;
				var result = 0;

				// TCode combines the server's registration codes with the user codes. A zero
				// return means the codes did not verify; any nonzero value is stored as the
				// activation code. result starts at 0 and is not checked afterward, unlike in
				// UpgradeLicense.
				var activationCode = LicenseFile.TCode(RegKey1, RegKey2, UserCode1, UserCode2, ref result);

				if (activationCode != 0) //we have success
				{
					// The first argument is true here and in the demo path, and false in both
					// upgrade paths.
					_licBo.ActivateLicense(true, LicenseFile, activationCode, 0);
					DialogResult = DialogResult.OK;
					Close();
				}
				else
				{
					ShowActivationNotSuccessfulMessageBox();
				}
			}
		}

		/// <summary>
		/// This is the fallback from ActivatePremiSys. If either the info check or the activation
		/// for RackArmorDemo returns nonzero, it returns without a message, so that attempt shows
		/// the user nothing.
		/// </summary>
		void ActivateRackArmorDemo(int licenseId)
		{
			//do one last attempt to check for valid premisys demo license:
			var licenseInfoCheck = new LicenseInfoCheck(licenseId, _textBoxPassword.Text, (int)ProductId.RackArmorDemo);

			//if we have a valid license to activate:
			if (licenseInfoCheck.ResultCode == ONLINE_ACTIVATION_SUCCESS)
			{
				var activateLicense = new ActivateLicense(licenseId, _textBoxPassword.Text, (int)ProductId.RackArmorDemo, UserCode1, UserCode2, 0, false);
				if (activateLicense.ResultCode == ONLINE_ACTIVATION_SUCCESS)
				{
					RegKey1 = activateLicense.RegCode1;
					RegKey2 = activateLicense.RegCode2;
					var result = 0;
					var activationCode = LicenseFile.TCode(RegKey1, RegKey2, UserCode1, UserCode2, ref result);

					if (activationCode != 0) //we have success
					{
						_licBo.ActivateLicense(true, LicenseFile, activationCode, 0);
						DialogResult = DialogResult.OK;
						Close();
					}
					else
					{
						ShowActivationNotSuccessfulMessageBox();
					}
				}
			}
		}

		/// <summary>
		/// The three subscription products differ only in their product ID and in the
		/// LicenseActivationBO function that records the activation code.
		/// </summary>
		void ActivateDashboard(int licenseId)
		{
			ActivateSubscriptionFeature(licenseId,
				(int)ProductId.PremDashBoard,
				LicenseActivationBO.ActivateDashboardLicense);
		}

        void ActivateYOUGetItFirst(int licenseId)
        {
            ActivateSubscriptionFeature(licenseId,
                (int)ProductId.YOUGetItFirst,
                LicenseActivationBO.ActivateYOUGetItFirstLicense);
        }

        void ActivatePremiSysRestApi(int licenseId)
        {
            ActivateSubscriptionFeature(licenseId,
                (int)ProductId.PremiSysRestApi,
                LicenseActivationBO.ActivatePremiSysRestApiLicense);
        }

        /// <summary>
        /// Unlike ActivatePremiSys, a failed info check or activation returns without a message and
        /// with no fallback. After TCode, activationFunc decides the outcome, and any result other
        /// than Success or Failure leaves the dialog open silently.
        /// </summary>
        private void ActivateSubscriptionFeature(
            int licenseId,
            int productId,
            Func<TelmeVanLicense, int, LicenseActivationBO.SubscriptionLicenseActivationResult> activationFunc)
        {
            var licenseInfoCheck = new LicenseInfoCheck(licenseId,
                _textBoxPassword.Text,
                productId);

            if (licenseInfoCheck.ResultCode != ONLINE_ACTIVATION_SUCCESS) return;

            var activateLicense = new ActivateLicense(licenseId,
                _textBoxPassword.Text,
                productId,
                UserCode1,
                UserCode2,
                0, //Old reg code 1
                false //not a ccp upgrade
                );

            if (activateLicense.ResultCode != ONLINE_ACTIVATION_SUCCESS) return;

            RegKey1 = activateLicense.RegCode1;
            RegKey2 = string.IsNullOrEmpty(activateLicense.RegCode2.ToString()) ? 0 : activateLicense.RegCode2;
            int result = 0;

            var activationCode = LicenseFile.TCode(RegKey1, RegKey2, UserCode1, UserCode2, ref result);
            switch (activationFunc(LicenseFile, activationCode))
            {
                case LicenseActivationBO.SubscriptionLicenseActivationResult.Success:
                    DialogResult = DialogResult.OK;
                    Close();
                    break;
                case (LicenseActivationBO.SubscriptionLicenseActivationResult.Failure):
                    ShowActivationNotSuccessfulMessageBox();
                    break;

            }

        }

		/// <summary>
		/// This is the upgrade path for PremiSysId; any non-success from the server shows the
		/// generic failure box and stops.
		/// </summary>
		void UpgradeLicense(int licenseId)
		{
			var licenseInfoCheck = new LicenseInfoCheck(licenseId,
				_textBoxPassword.Text, (int)ProductId.PremiSysId);

			if (licenseInfoCheck.ResultCode != ONLINE_ACTIVATION_SUCCESS)
			{
				ShowActivationNotSuccessfulMessageBox();
				return;
			}

			var activateLicense = new ActivateLicense(licenseId,
				_textBoxPassword.Text,
				(int)ProductId.PremiSysId,
				UserCode1,
				UserCode2,
				0, //Old reg code 1
				false //not a ccp upgrade
				);

			if (activateLicense.ResultCode != ONLINE_ACTIVATION_SUCCESS)
			{
				ShowActivationNotSuccessfulMessageBox();
				return;
			}

			RegKey1 = activateLicense.RegCode1;
			RegKey2 = string.IsNullOrEmpty(activateLicense.RegCode2.ToString()) ? 0 : activateLicense.RegCode2;
			// Unlike the activation paths, result starts at 1 and TCRegKey2Seed is set to 180
			// before TCode, the same setup as LicenseUpgrade.UpgradeClients. A negative result
			// after the call counts as failure; otherwise result is passed on to ActivateLicense.
			int result = 1;
			LicenseFile.TCRegKey2Seed = 180;

			var activationCode = LicenseFile.TCode(RegKey1, RegKey2, UserCode1, UserCode2, ref result);

			if (activationCode != 0 && result > -1) //we have success
			{
				_licBo.ActivateLicense(false, LicenseFile, activationCode, result);
				DialogResult = DialogResult.OK;
				Close();
			}
			else
			{
				ShowActivationNotSuccessfulMessageBox();
			}
		}

		/// <summary>
		/// This message is shared by every credential or verification failure; the method is static
		/// because it touches no form state.
		/// </summary>
		private static void ShowActivationNotSuccessfulMessageBox()
		{
            MessageBox.Show(TelmeVanResources.The_activation_was_not_successful_license_id_and_password, TelmeVanResources.Activation_Failure,
				MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
        #endregion

		/// <summary>
		/// The designer also makes this button the CancelButton with DialogResult Cancel, so
		/// pressing Escape closes the dialog the same way.
		/// </summary>
		void _buttonCancel_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		[ExcludeFromCodeCoverage]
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

		#region InitializeComponent

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this._textBoxLicenseID = new System.Windows.Forms.TextBox();
			this._labelLicenseID = new System.Windows.Forms.Label();
			this._labelPassword = new System.Windows.Forms.Label();
			this._textBoxPassword = new System.Windows.Forms.TextBox();
			this._buttonOK = new System.Windows.Forms.Button();
			this._buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// _textBoxLicenseID
			// 
			this._textBoxLicenseID.Location = new System.Drawing.Point(84, 10);
			this._textBoxLicenseID.Name = "_textBoxLicenseID";
			this._textBoxLicenseID.Size = new System.Drawing.Size(191, 20);
			this._textBoxLicenseID.TabIndex = 0;
			// 
			// _labelLicenseID
			// 
			this._labelLicenseID.AutoSize = true;
			this._labelLicenseID.Location = new System.Drawing.Point(16, 13);
			this._labelLicenseID.Name = "_labelLicenseID";
			this._labelLicenseID.Size = new System.Drawing.Size(61, 13);
			this._labelLicenseID.TabIndex = 1;
			this._labelLicenseID.Text = "License ID:";
			// 
			// _labelPassword
			// 
			this._labelPassword.AutoSize = true;
			this._labelPassword.Location = new System.Drawing.Point(16, 44);
			this._labelPassword.Name = "_labelPassword";
			this._labelPassword.Size = new System.Drawing.Size(56, 13);
			this._labelPassword.TabIndex = 2;
			this._labelPassword.Text = "Password:";
			// 
			// _textBoxPassword
			// 
			this._textBoxPassword.Location = new System.Drawing.Point(84, 37);
			this._textBoxPassword.Name = "_textBoxPassword";
			this._textBoxPassword.PasswordChar = '*';
			this._textBoxPassword.Size = new System.Drawing.Size(191, 20);
			this._textBoxPassword.TabIndex = 3;
			// 
			// _buttonOK
			// 
			this._buttonOK.Location = new System.Drawing.Point(60, 70);
			this._buttonOK.Name = "_buttonOK";
			this._buttonOK.Size = new System.Drawing.Size(69, 32);
			this._buttonOK.TabIndex = 4;
			this._buttonOK.Text = "OK";
			this._buttonOK.UseVisualStyleBackColor = true;
			this._buttonOK.Click += new System.EventHandler(this._buttonOK_Click);
			// 
			// _buttonCancel
			// 
			this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this._buttonCancel.Location = new System.Drawing.Point(158, 70);
			this._buttonCancel.Name = "_buttonCancel";
			this._buttonCancel.Size = new System.Drawing.Size(69, 32);
			this._buttonCancel.TabIndex = 5;
			this._buttonCancel.Text = "Cancel";
			this._buttonCancel.UseVisualStyleBackColor = true;
			this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
			// 
			// ActivateOnline
			// 
			this.AcceptButton = this._buttonOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this._buttonCancel;
			this.ClientSize = new System.Drawing.Size(294, 115);
			this.Controls.Add(this._buttonCancel);
			this.Controls.Add(this._buttonOK);
			this.Controls.Add(this._textBoxPassword);
			this.Controls.Add(this._labelPassword);
			this.Controls.Add(this._labelLicenseID);
			this.Controls.Add(this._textBoxLicenseID);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ActivateOnline";
			this.Text = "Online Registration";
			this.TopMost = true;
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion
	}
}
