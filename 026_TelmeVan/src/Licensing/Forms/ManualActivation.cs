/*
 * Shows a dialog that displays two user codes taken from a license file and collects two
 * registration keys typed by the user. On OK the keys are parsed and passed with the user codes to
 * the license file's TCode check. A nonzero result code is then handed to a LicenseActivationBO
 * activation routine. The constructor used picks the routine: the first serves purchase or
 * trial-extension activation, the second a subscription activation chosen by product id.
 */
namespace TelmeVan.Licensing.Forms
{
    using System;
    using System.Windows.Forms;

    using TelmeVan.Licensing.LicenseFiles;
    using TelmeVan.Licensing.Enums;

    public class ManualActivation : Form
    {
        /// <summary>
        /// _extendTrial and _isDashboard together pick the branch in _buttonOK_Click: trial
        /// extension needs _extendTrial true and _isDashboard false, purchase needs both false.
        /// </summary>
        private readonly bool _extendTrial;
        private System.ComponentModel.IContainer components;
        private readonly LicenseActivationBO _licBo;
        private readonly bool _isDashboard;

        /// <summary>
        /// Both user codes are filled from the license file in each constructor, shown read-only on
        /// load and passed unchanged to TCode.
        /// </summary>
        public int UserCode1 { get; set; }
        public int UserCode2 { get; set; }

        /// <summary>
        /// The keys start at 0 and change only when their text parses as an int in _buttonOK_Click.
        /// </summary>
        public int RegKey1 { get; set; }
        public int RegKey2 { get; set; }

        public TelmeVanLicense LicenseFile { get; set; }

        /// <summary>
        /// In purchase or trial-extension mode _isDashboard is false, so _productId keeps its
        /// default value and is never read.
        /// </summary>
        public ManualActivation(TelmeVanLicense licenseFile, bool extendTrial)
        {
            InitializeComponent();

            LicenseFile = licenseFile;


            UserCode1 = LicenseFile.TCSessionCode;
            UserCode2 = LicenseFile.CPCompNo;

            RegKey1 = 0;
            RegKey2 = 0;

            _extendTrial = extendTrial;
            _licBo = new LicenseActivationBO();
            _isDashboard = false;
        }
        /// <summary>
        /// In subscription mode _isDashboard is true and _extendTrial stays false, so no trial seed
        /// is set and _productId selects the activator.
        /// </summary>
        public ManualActivation(TelmeVanLicense telmevanLicenseFile, ActivateOnline.ProductId productId)
        {
            InitializeComponent();

            this.LicenseFile = telmevanLicenseFile;


            UserCode1 = LicenseFile.TCSessionCode;
            UserCode2 = LicenseFile.CPCompNo;

            RegKey1 = 0;
            RegKey2 = 0;
            _isDashboard = true;
            _productId = productId;
        }

        private void _buttonOK_Click(object sender, EventArgs e)
        {
            bool cont = false;

            // An untouched Key1 box still holds the designer default "0", so it is rejected here
            // and the method returns before parsing.
            if (_textBoxKey1.Text.Trim().Equals("0") || string.IsNullOrEmpty(_textBoxKey1.Text.Trim()))
            {
                cont = true;
                MessageBox.Show(TelmeVanResources.Please_enter_a_valid_Registration_Key_for_Reg_Key_1_, TelmeVanResources.Invalid_Key_Code, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            int code;
            // Text that is not a whole number within int range, such as "12a" or "99999999999",
            // fails TryParse, and cont then skips the remaining steps.
            if (int.TryParse(_textBoxKey1.Text.Trim(), out code))
                RegKey1 = code;
            else
            {
                cont = true;
                MessageBox.Show(TelmeVanResources.Please_enter_a_valid_Registration_Key_for_Reg_Key_1_, TelmeVanResources.Invalid_Key_Code, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            int key;
            if (!cont && int.TryParse(_textBoxKey2.Text.Trim(), out key))
                RegKey2 = key;
            else if (!cont)
            {
                // Key2 is optional: a blank box counts as 0, while non-numeric text is an error.
                if (string.IsNullOrEmpty(_textBoxKey2.Text.Trim()))
                    RegKey2 = 0;
                else
                {
                    cont = true;
                    MessageBox.Show(TelmeVanResources.Please_enter_a_valid_Registration_Key_for_Reg_Key_2_or_exclude_it_, TelmeVanResources.Invalid_Key_Code, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }

            if (!cont)
            {
                int codeNo = 0;
                // a trial extension seeds the second key with the trial period, otherwise this is a purchase
                if (_extendTrial && !_isDashboard)
                {
                    LicenseFile.TCRegKey2Seed = 180;
                }

                // codeNo starts at 0 and is passed by ref, so TCode may overwrite it; rc is the
                // result code tested below.
                int rc = LicenseFile.TCode(RegKey1, RegKey2, UserCode1, UserCode2, ref codeNo);

                // Acceptance needs a nonzero rc plus either a codeNo of 0 or more or an rc that
                // names a TriggerCodes member; rc 5 with codeNo left at 0 is accepted, while rc 0
                // never is.
                if (rc != 0 && (codeNo > -1 || Enum.IsDefined(typeof(TriggerCodes), rc)))
                {
                    if (_extendTrial && !_isDashboard)
                    {
                        // Only this branch forwards the codeNo from TCode, and it neither closes
                        // the dialog nor sets DialogResult.
                        _licBo.ActivateLicense(false, LicenseFile, rc, codeNo);
                    }
                    else if (!_isDashboard)
                    {
                        // When DoorLimitExceedLicense reports true for rc, the dialog closes
                        // without activating and without an OK result.
                        if (LicenseActivationBO.DoorLimitExceedLicense(rc))
                        {
                            Close();
                            return;
                        }
                        _licBo.ActivateLicense(true, LicenseFile, rc, 0);

                        DialogResult = DialogResult.OK;
                        Close();
                    }
                    else if (_isDashboard)
                    {
                        // Each product maps to its own activator, and any product not listed
                        // yields false.
                        var isActivated = _productId switch
                        {
                            ActivateOnline.ProductId.PremDashBoard => LicenseActivationBO.ActivateDashboardLicense(LicenseFile, rc) ==
                                                                      LicenseActivationBO.SubscriptionLicenseActivationResult.Success,
                            ActivateOnline.ProductId.YOUGetItFirst => (LicenseActivationBO.ActivateYOUGetItFirstLicense(LicenseFile, rc) ==
                                                                    LicenseActivationBO.SubscriptionLicenseActivationResult.Success),
                            ActivateOnline.ProductId.PremiSysId => (LicenseActivationBO.ActivatePremiSysRestApiLicense(LicenseFile, rc) ==
                                                                LicenseActivationBO.SubscriptionLicenseActivationResult.Success),
                            _ => false,
                        };
                        // When activation does not report Success, the dialog stays open and no
                        // message is shown here.
                        if (isActivated)
                        {
                            DialogResult = DialogResult.OK;
                            Close();
                        }

                    }
                }
                else
                    MessageBox.Show(TelmeVanResources.The_activation_was_not_successful_verify_keys, TelmeVanResources.Activation_Failure, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void _buttonCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// This runs after the constructor has set UserCode1 and UserCode2, so the read-only boxes
        /// show the license values.
        /// </summary>
        private void ManualActivation_Load(object sender, EventArgs e)
        {
            _textBoxCode1.Text = UserCode1.ToString();
            _textBoxCode2.Text = UserCode2.ToString();
        }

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
            this._labelCode1 = new System.Windows.Forms.Label();
            this._labelCode2 = new System.Windows.Forms.Label();
            this._textBoxCode1 = new System.Windows.Forms.TextBox();
            this._textBoxCode2 = new System.Windows.Forms.TextBox();
            this._buttonOK = new System.Windows.Forms.Button();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._labelKey1 = new System.Windows.Forms.Label();
            this._labelKey2 = new System.Windows.Forms.Label();
            this._textBoxKey1 = new System.Windows.Forms.TextBox();
            this._textBoxKey2 = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // _labelCode1
            // 
            this._labelCode1.AutoSize = true;
            this._labelCode1.Location = new System.Drawing.Point(23, 11);
            this._labelCode1.Name = "_labelCode1";
            this._labelCode1.Size = new System.Drawing.Size(44, 13);
            this._labelCode1.TabIndex = 0;
            this._labelCode1.Text = "Code 1:";
            // 
            // _labelCode2
            // 
            this._labelCode2.AutoSize = true;
            this._labelCode2.Location = new System.Drawing.Point(23, 41);
            this._labelCode2.Name = "_labelCode2";
            this._labelCode2.Size = new System.Drawing.Size(44, 13);
            this._labelCode2.TabIndex = 1;
            this._labelCode2.Text = "Code 2:";
            // 
            // _textBoxCode1
            // 
            this._textBoxCode1.Location = new System.Drawing.Point(73, 8);
            this._textBoxCode1.Name = "_textBoxCode1";
            this._textBoxCode1.ReadOnly = true;
            this._textBoxCode1.Size = new System.Drawing.Size(157, 20);
            this._textBoxCode1.TabIndex = 2;
            // 
            // _textBoxCode2
            // 
            this._textBoxCode2.Location = new System.Drawing.Point(73, 38);
            this._textBoxCode2.Name = "_textBoxCode2";
            this._textBoxCode2.ReadOnly = true;
            this._textBoxCode2.Size = new System.Drawing.Size(157, 20);
            this._textBoxCode2.TabIndex = 3;
            // 
            // _buttonOK
            // 
            this._buttonOK.Location = new System.Drawing.Point(250, 32);
            this._buttonOK.Name = "_buttonOK";
            this._buttonOK.Size = new System.Drawing.Size(85, 23);
            this._buttonOK.TabIndex = 4;
            this._buttonOK.Text = "OK";
            this._buttonOK.UseVisualStyleBackColor = true;
            this._buttonOK.Click += new System.EventHandler(this._buttonOK_Click);
            // 
            // _buttonCancel
            // 
            this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._buttonCancel.Location = new System.Drawing.Point(250, 61);
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.Size = new System.Drawing.Size(85, 23);
            this._buttonCancel.TabIndex = 5;
            this._buttonCancel.Text = "Cancel";
            this._buttonCancel.UseVisualStyleBackColor = true;
            this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
            // 
            // _labelKey1
            // 
            this._labelKey1.AutoSize = true;
            this._labelKey1.Location = new System.Drawing.Point(7, 81);
            this._labelKey1.Name = "_labelKey1";
            this._labelKey1.Size = new System.Drawing.Size(60, 13);
            this._labelKey1.TabIndex = 6;
            this._labelKey1.Text = "Reg Key 1:";
            // 
            // _labelKey2
            // 
            this._labelKey2.AutoSize = true;
            this._labelKey2.Location = new System.Drawing.Point(7, 108);
            this._labelKey2.Name = "_labelKey2";
            this._labelKey2.Size = new System.Drawing.Size(60, 13);
            this._labelKey2.TabIndex = 7;
            this._labelKey2.Text = "Reg Key 2:";
            // 
            // _textBoxKey1
            // 
            this._textBoxKey1.Location = new System.Drawing.Point(73, 78);
            this._textBoxKey1.Name = "_textBoxKey1";
            this._textBoxKey1.Size = new System.Drawing.Size(157, 20);
            this._textBoxKey1.TabIndex = 7;
            this._textBoxKey1.Text = "0";
            // 
            // _textBoxKey2
            // 
            this._textBoxKey2.Location = new System.Drawing.Point(73, 105);
            this._textBoxKey2.Name = "_textBoxKey2";
            this._textBoxKey2.Size = new System.Drawing.Size(157, 20);
            this._textBoxKey2.TabIndex = 9;
            this._textBoxKey2.Text = "0";
            // 
            // ManualActivation
            // 
            this.AcceptButton = this._buttonOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._buttonCancel;
            this.ClientSize = new System.Drawing.Size(356, 146);
            this.Controls.Add(this._textBoxKey2);
            this.Controls.Add(this._textBoxKey1);
            this.Controls.Add(this._labelKey2);
            this.Controls.Add(this._labelKey1);
            this.Controls.Add(this._buttonCancel);
            this.Controls.Add(this._buttonOK);
            this.Controls.Add(this._textBoxCode2);
            this.Controls.Add(this._textBoxCode1);
            this.Controls.Add(this._labelCode2);
            this.Controls.Add(this._labelCode1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ManualActivation";
            this.Text = "Manual Registration";
            this.Load += new System.EventHandler(this.ManualActivation_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        /// <summary>
        /// Both key boxes default to "0", so an untouched Key2 parses to 0 while an untouched Key1
        /// is rejected.
        /// </summary>
        private Label _labelCode1;
        private Label _labelCode2;
        private TextBox _textBoxCode1;
        private TextBox _textBoxCode2;
        private Button _buttonOK;
        private Button _buttonCancel;
        private Label _labelKey1;
        private Label _labelKey2;
        private TextBox _textBoxKey1;
        private TextBox _textBoxKey2;
        private readonly ActivateOnline.ProductId _productId;
    }
}
