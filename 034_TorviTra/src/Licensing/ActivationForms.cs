/*
 * Two dialogs turn user input into a pair of registration keys and check them against the licence
 * file. ManualActivation lays out two labelled key boxes. Its OK button sends the trimmed text to
 * the virtual Activate, which validates it and then calls ApplyKeys. OnlineActivation reuses the
 * same form with other labels and overrides Activate: it gets the keys from the server's
 * LicenseInfoCheck and ActivateLicense, then calls the same ApplyKeys. Only ApplyKeys sets
 * DialogResult.OK and closes the form. Each rejected input shows an error box and leaves the form
 * open for another try.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ConSoft.SOLOServer.Components.ClientServices;

namespace TorviTra.Licensing
{
    /// <summary>
    /// Activation by the two registration keys that the user gets for the user codes shown. The
    /// keys count only when the licence file reads them as the trigger code asked for.
    /// </summary>
    public class ManualActivation : Form
    {
        /// <summary>
        /// Supplies the session code and computer number shown as user codes and sent with the
        /// keys, and reads the keys in ApplyKeys.
        /// </summary>
        protected readonly VideoLicenseFile LicenseFile;
        /// <summary>
        /// The code TCode must return for the keys to count; OnlineActivation also tests it against
        /// ActivateFromDemo.
        /// </summary>
        protected readonly VideoTriggerCodes TriggerCode;
        /// <summary>
        /// Read only by the OK handler; in OnlineActivation the two boxes hold the order id and the
        /// password.
        /// </summary>
        private readonly TextBox _textBoxKey1 = new TextBox { Location = new Point(130, 70), Width = 150 };
        private readonly TextBox _textBoxKey2 = new TextBox { Location = new Point(130, 100), Width = 150 };

        /// <summary>
        /// Dereferences licenseFile to build the user-code lines, so a null licenseFile throws
        /// before the form exists.
        /// </summary>
        public ManualActivation(VideoLicenseFile licenseFile, VideoTriggerCodes triggerCode)
            : this(licenseFile, triggerCode, "User code 1: " + licenseFile.TCSessionCode, "User code 2: " + licenseFile.CPCompNo, "Reg key 1:", "Reg key 2:")
        {
        }

        /// <summary>
        /// Places every control at a fixed position; subclasses change only the four label texts.
        /// </summary>
        protected ManualActivation(VideoLicenseFile licenseFile, VideoTriggerCodes triggerCode, string line1, string line2, string field1, string field2)
        {
            LicenseFile = licenseFile;
            TriggerCode = triggerCode;
            Text = "License";
            ClientSize = new Size(300, 170);
            // OK has no DialogResult, so clicking it never closes the form by itself; Cancel
            // closes with DialogResult.Cancel.
            var ok = new Button { Text = "OK", Location = new Point(130, 135) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(210, 135) };
            // Trimming means surrounding spaces never make parsing fail; the virtual call lets the
            // subclass replace the whole step.
            ok.Click += (sender, e) => Activate(_textBoxKey1.Text.Trim(), _textBoxKey2.Text.Trim());
            Controls.AddRange(new Control[]
            {
                new Label { Text = line1, Location = new Point(10, 10), AutoSize = true },
                new Label { Text = line2, Location = new Point(10, 35), AutoSize = true },
                new Label { Text = field1, Location = new Point(10, 73), AutoSize = true }, _textBoxKey1,
                new Label { Text = field2, Location = new Point(10, 103), AutoSize = true }, _textBoxKey2,
                ok, cancel
            });
            // Enter clicks OK and Escape clicks Cancel.
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// Key 1 must parse as a non-zero int, while key 2 only has to parse: "0" is rejected in
        /// the first box but accepted in the second.
        /// </summary>
        protected virtual void Activate(string key1, string key2)
        {
            if (!int.TryParse(key1, out int regKey1) || regKey1 == 0)
            {
                MessageBox.Show(ElmebexLicensingResource.InvalidRegKey1, ElmebexLicensingResource.ActivationError, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (!int.TryParse(key2, out int regKey2))
            {
                MessageBox.Show(ElmebexLicensingResource.EnterRegKey2, ElmebexLicensingResource.ActivationError, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            ApplyKeys(regKey1, regKey2);
        }

        /// <summary>
        /// Sends both keys to TCode with the same session code and computer number the user saw.
        /// The keys count only when the returned code equals TriggerCode and the out value is not
        /// negative.
        /// </summary>
        protected void ApplyKeys(int regKey1, int regKey2)
        {
            int value = 0;
            int code = LicenseFile.TCode(regKey1, regKey2, LicenseFile.TCSessionCode, LicenseFile.CPCompNo, ref value);
            if (code != (int)TriggerCode || value < 0)
            {
                MessageBox.Show(ElmebexLicensingResource.InvalidKeyCode, ElmebexLicensingResource.ActivationError, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // The success path is the only place the form closes itself with DialogResult.OK,
            // which tells the ShowDialog caller the licence changed.
            MessageBox.Show(ElmebexLicensingResource.LicenseUpgradedSuccessfully, ElmebexLicensingResource.Success);
            DialogResult = DialogResult.OK;
            Close();
        }
    }

    /// <summary>
    /// Activation through the activation server: the order (licence) id and its password give the
    /// registration keys, which the licence file then reads as in manual activation.
    /// </summary>
    public class OnlineActivation : ManualActivation
    {
        /// <summary>
        /// Sent to both server calls to name the product being licensed.
        /// </summary>
        private readonly int _productId;

        public OnlineActivation(VideoLicenseFile licenseFile, VideoTriggerCodes triggerCode, int productId)
            : base(licenseFile, triggerCode, "Enter the order ID and the password", "that you received.", "Order ID:", "Password:")
        {
            _productId = productId;
        }

        /// <summary>
        /// Here the first box holds the order id, which must parse as an int, and the second holds
        /// the password, passed on as trimmed.
        /// </summary>
        protected override void Activate(string licenseId, string password)
        {
            if (!int.TryParse(licenseId, out int id))
            {
                MessageBox.Show(ElmebexLicensingResource.InvalidLicenseID, ElmebexLicensingResource.InvalidLicenseIDTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // A non-zero ResultCode is reported as a wrong id or password, and no activation is
            // requested.
            var check = new LicenseInfoCheck(id, password, _productId);
            if (check.ResultCode != 0)
            {
                MessageBox.Show(ElmebexLicensingResource.InvalidLicenseIDOrPwd, ElmebexLicensingResource.InvalidLicenseIDOrPwdTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Sends the same user codes that manual activation shows. The last argument is true
            // for every trigger except ActivateFromDemo.
            var activation = new ActivateLicense(id, password, _productId, LicenseFile.TCSessionCode, LicenseFile.CPCompNo, 0,
                TriggerCode != VideoTriggerCodes.ActivateFromDemo);
            if (activation.ResultCode != 0)
            {
                MessageBox.Show(ElmebexLicensingResource.OnlineActivationError, ElmebexLicensingResource.OnlineActivationErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Keys from the server pass the same TCode check as typed keys.
            ApplyKeys(activation.RegCode1, activation.RegCode2);
        }
    }
}
