/*
 * Lets the user type two registration keys by hand, shown next to the two user codes taken from
 * the license file, and applies them as one of three upgrade kinds chosen at construction. OK
 * checks that both keys parse as integers and dispatches on the upgrade type to a helper. That
 * helper verifies the keys with TCode and, on a nonzero code, records it through
 * LicenseActivationBO. Success closes the dialog with DialogResult OK. Any failed check shows an
 * error and leaves the dialog open for another try.
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using TelmeVan.Properties;
using TelmeVan.Licensing.LicenseFiles;

namespace TelmeVan.Licensing.Forms
{
	public class LicenseUpgrade : Form
	{

		private LicenseActivationBO _licBo;
		private LicensedFeature _feature;
		private System.ComponentModel.IContainer components;
		private TextBox _textBoxKey2;
		private TextBox _textBoxKey1;
		private Label _labelKey2;
		private Label _labelKey1;
		private TextBox _textBoxCode2;
		private TextBox _textBoxCode1;
		private Label _labelCode2;
		private Label _labelCode1;
		private Button _buttonCancel;
		private Button _buttonOK;

		/// <summary>
		/// The constructors set this, and its value picks the OK handler's branch.
		/// </summary>
		private LicenseUpgradeType _UpgradeType { get; set; }
		public int UserCode1 { get; set; }
		public int UserCode2 { get; set; }
		public TelmeVanLicense _LicenseFile { get; set; }

		/// <summary>
		/// This constructor leaves _LicenseFile null, so the helpers that call TCode need a form
		/// built with one of the other constructors.
		/// </summary>
		public LicenseUpgrade()
		{
			InitializeComponent();
			_licBo = new LicenseActivationBO();
		}

		public LicenseUpgrade(TelmeVanLicense licenseFile, LicenseUpgradeType upgradeType) :
			this()
		{
			_LicenseFile = licenseFile;
			UserCode1 = _LicenseFile.TCSessionCode;
			UserCode2 = _LicenseFile.CPCompNo;
			_UpgradeType = upgradeType;
		}

		/// <summary>
		/// The feature variant forces EnableFeature, so the OK button calls EnableLicensedFeature
		/// with this feature.
		/// </summary>
		public LicenseUpgrade(TelmeVanLicense licenseFile, LicensedFeature feature) :
			this(licenseFile, LicenseUpgradeType.EnableFeature)
		{
			_feature = feature;
		}

		private void _buttonOK_Click(object sender, EventArgs e)
		{
			// Reg key 1 may not be empty or the text "0". Key 2 has no such check, although it
			// must still parse as an integer.
			if (_textBoxKey1.Text.Trim().Equals("0") ||
				string.IsNullOrEmpty(_textBoxKey1.Text.Trim()))
			{
                MessageBox.Show(TelmeVanResources.Please_enter_a_valid_Registration_Key_for_Reg_Key_1_, TelmeVanResources.Invalid_Key_Code, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			int key1;
			int key2;

			if (int.TryParse(_textBoxKey1.Text, out key1))
			{
				if (int.TryParse(_textBoxKey2.Text, out key2))
				{
					bool success = false;
					//do the upgrade operation:
					switch (_UpgradeType)
					{
						case LicenseUpgradeType.EnableFeature:
							success = EnableLicensedFeature(key1, key2);
							break;

						// For NumberClients, a key 2 of zero or less leaves success false, so the
						// generic failure message appears rather than a key-specific one.
						case LicenseUpgradeType.NumberClients:
							//reg key 2 must be greater than 0
							if (key2 > 0)
							{
								success = UpgradeClients(key1, key2);
							}
							break;

						case LicenseUpgradeType.FeatureSet:
							success = UpgradeActivateProduct(key1, key2);
							break;
					}

					// An upgrade type with no case above also ends here as a failure.
					if (success)
					{
						DialogResult = DialogResult.OK;
						Close();
					}
					else
					{
                        MessageBox.Show(TelmeVanResources.The_activation_was_not_successful_verify_keys, TelmeVanResources.Activation_Failure,
							MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
				}
				else
				{
                    MessageBox.Show(TelmeVanResources.Please_enter_a_valid_Registration_Key_for_Reg_Key_2_or_exclude_it_, TelmeVanResources.Invalid_Key_Code, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			else
			{
                MessageBox.Show(TelmeVanResources.Please_enter_a_valid_Registration_Key_for_Reg_Key_1_, TelmeVanResources.Invalid_Key_Code, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void _buttonCancel_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		/// <summary>
		/// The read-only code boxes are filled on Load, after the constructor has set UserCode1 and
		/// UserCode2.
		/// </summary>
		private void LicenseUpgrade_Load(object sender, EventArgs e)
		{
			_textBoxCode1.Text = UserCode1.ToString();
			_textBoxCode2.Text = UserCode2.ToString();
		}

        /// <summary>
        /// This passes _LicenseFile.CPCompNo rather than UserCode2. The constructor sets both from
        /// the same property, so they match unless UserCode2 is reassigned through its public
        /// setter.
        /// </summary>
        private bool EnableLicensedFeature(int regKey1, int regKey2)
        {
            bool result = false;

            //verify license file key codes:
            int seed = 0;
            int code = _LicenseFile.TCode(regKey1, regKey2, UserCode1,
                _LicenseFile.CPCompNo, ref seed);

            if (code != 0)
                //we have success
            {
                _licBo.ActivateFeature(_LicenseFile, _feature);
                result = true;
            }
            return result;
        }

		/// <summary>
		/// This follows ActivateOnline's activation path: seed 0 is not checked afterward, and any
		/// nonzero code is recorded with the first argument false and a last argument of 0.
		/// </summary>
		bool UpgradeActivateProduct(int regKey1, int regKey2)
		{
			bool result = false;
			int seed = 0;

			var code = _LicenseFile.TCode(regKey1, regKey2, UserCode1, UserCode2, ref seed);
			if (code != 0) //we have success
			{
				_licBo.ActivateLicense(false, _LicenseFile, code, 0);
				result = true;
			}

			return result;
		}

		/// <summary>
		/// For a client-count upgrade, seed starts at 1 and TCRegKey2Seed is set to 180 before
		/// TCode. A negative seed after the call counts as failure; otherwise seed is passed to
		/// ActivateLicense, as in ActivateOnline.UpgradeLicense.
		/// </summary>
		private bool UpgradeClients(int regKey1, int regKey2)
		{
			bool result = false;
			int seed = 1; //The value of 1 specifies try to verify as a client license upgrade.
			_LicenseFile.TCRegKey2Seed = 180;

			//verify license file key codes:
			int code = _LicenseFile.TCode(regKey1, regKey2, UserCode1,
				_LicenseFile.CPCompNo, ref seed);

			if (code != 0 && seed > -1) //we have success
			{
				_licBo.ActivateLicense(false, _LicenseFile, code, seed);
				result = true;
			}
			return result;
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

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this._textBoxKey2 = new System.Windows.Forms.TextBox();
			this._textBoxKey1 = new System.Windows.Forms.TextBox();
			this._labelKey2 = new System.Windows.Forms.Label();
			this._labelKey1 = new System.Windows.Forms.Label();
			this._textBoxCode2 = new System.Windows.Forms.TextBox();
			this._textBoxCode1 = new System.Windows.Forms.TextBox();
			this._labelCode2 = new System.Windows.Forms.Label();
			this._labelCode1 = new System.Windows.Forms.Label();
			this._buttonCancel = new System.Windows.Forms.Button();
			this._buttonOK = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// _textBoxKey2
			// 
			this._textBoxKey2.Location = new System.Drawing.Point(81, 119);
			this._textBoxKey2.Name = "_textBoxKey2";
			this._textBoxKey2.Size = new System.Drawing.Size(244, 20);
			this._textBoxKey2.TabIndex = 17;
			// 
			// _textBoxKey1
			// 
			this._textBoxKey1.Location = new System.Drawing.Point(81, 92);
			this._textBoxKey1.Name = "_textBoxKey1";
			this._textBoxKey1.Size = new System.Drawing.Size(244, 20);
			this._textBoxKey1.TabIndex = 16;
			// 
			// _labelKey2
			// 
			this._labelKey2.AutoSize = true;
			this._labelKey2.Location = new System.Drawing.Point(15, 126);
			this._labelKey2.Name = "_labelKey2";
			this._labelKey2.Size = new System.Drawing.Size(60, 13);
			this._labelKey2.TabIndex = 15;
			this._labelKey2.Text = "Reg Key 2:";
			// 
			// _labelKey1
			// 
			this._labelKey1.AutoSize = true;
			this._labelKey1.Location = new System.Drawing.Point(15, 95);
			this._labelKey1.Name = "_labelKey1";
			this._labelKey1.Size = new System.Drawing.Size(60, 13);
			this._labelKey1.TabIndex = 14;
			this._labelKey1.Text = "Reg Key 1:";
			// 
			// _textBoxCode2
			// 
			this._textBoxCode2.Location = new System.Drawing.Point(81, 49);
			this._textBoxCode2.Name = "_textBoxCode2";
			this._textBoxCode2.ReadOnly = true;
			this._textBoxCode2.Size = new System.Drawing.Size(244, 20);
			this._textBoxCode2.TabIndex = 13;
			// 
			// _textBoxCode1
			// 
			this._textBoxCode1.Location = new System.Drawing.Point(81, 20);
			this._textBoxCode1.Name = "_textBoxCode1";
			this._textBoxCode1.ReadOnly = true;
			this._textBoxCode1.Size = new System.Drawing.Size(244, 20);
			this._textBoxCode1.TabIndex = 12;
			// 
			// _labelCode2
			// 
			this._labelCode2.AutoSize = true;
			this._labelCode2.Location = new System.Drawing.Point(31, 52);
			this._labelCode2.Name = "_labelCode2";
			this._labelCode2.Size = new System.Drawing.Size(44, 13);
			this._labelCode2.TabIndex = 11;
			this._labelCode2.Text = "Code 2:";
			// 
			// _labelCode1
			// 
			this._labelCode1.AutoSize = true;
			this._labelCode1.Location = new System.Drawing.Point(31, 23);
			this._labelCode1.Name = "_labelCode1";
			this._labelCode1.Size = new System.Drawing.Size(44, 13);
			this._labelCode1.TabIndex = 10;
			this._labelCode1.Text = "Code 1:";
			// 
			// _buttonCancel
			// 
			this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this._buttonCancel.Location = new System.Drawing.Point(359, 55);
			this._buttonCancel.Name = "_buttonCancel";
			this._buttonCancel.Size = new System.Drawing.Size(85, 23);
			this._buttonCancel.TabIndex = 19;
			this._buttonCancel.Text = "Cancel";
			this._buttonCancel.UseVisualStyleBackColor = true;
			this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
			// 
			// _buttonOK
			// 
			this._buttonOK.Location = new System.Drawing.Point(359, 23);
			this._buttonOK.Name = "_buttonOK";
			this._buttonOK.Size = new System.Drawing.Size(85, 23);
			this._buttonOK.TabIndex = 18;
			this._buttonOK.Text = "OK";
			this._buttonOK.UseVisualStyleBackColor = true;
			this._buttonOK.Click += new System.EventHandler(this._buttonOK_Click);
			// 
			// LicenseUpgrade
			// 
			this.AcceptButton = this._buttonOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this._buttonCancel;
			this.ClientSize = new System.Drawing.Size(462, 174);
			this.Controls.Add(this._buttonCancel);
			this.Controls.Add(this._buttonOK);
			this.Controls.Add(this._textBoxKey2);
			this.Controls.Add(this._textBoxKey1);
			this.Controls.Add(this._labelKey2);
			this.Controls.Add(this._labelKey1);
			this.Controls.Add(this._textBoxCode2);
			this.Controls.Add(this._textBoxCode1);
			this.Controls.Add(this._labelCode2);
			this.Controls.Add(this._labelCode1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "LicenseUpgrade";
			this.ShowIcon = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "License Manager";
			this.Load += new System.EventHandler(this.LicenseUpgrade_Load);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion
	}
}
