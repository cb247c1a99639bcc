using System.Windows.Forms;
using TorviTra.Properties;

namespace TorviTra.Licensing
{
    public class LicenseActivationMainForm : Form
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Label labelTrialMode;
        private System.Windows.Forms.Label labelActivatedMode;
        private System.Windows.Forms.Label labelEvaluationDays;
        private System.Windows.Forms.Label labelTrialPeriod;
        private System.Windows.Forms.Label labelDaysLeft;
        private System.Windows.Forms.GroupBox groupOnlineManual;
        private System.Windows.Forms.RadioButton radioButtonOnline;
        private System.Windows.Forms.RadioButton radioButtonManual;
        private System.Windows.Forms.Button btnActivateTrialVersion;
        private System.Windows.Forms.Button btnExtendTrialPeriod;
        private System.Windows.Forms.Button btnUpgradeNumberOfAvailableLicenses;
        private System.Windows.Forms.Label labelTotalNumberOfLicensesText;
        private System.Windows.Forms.Label labelTotalNumberOfLicensesValue;

        #region Properties
        public bool IsInTrialMode { get; private set; }

        public int TrialPeriod { get; private set; }

        public int TotalLicenses { get; private set; }

        public VideoLicenseFile ElmebexLicenseFile { get; private set; }

        #endregion

        public LicenseActivationMainForm()
        {
            InitializeComponent();
        }

        public void Initialize(string licenseFilePath, string licenseFilePwd)
        {
            ElmebexLicenseFile = new VideoLicenseFile();
            ElmebexLicenseFile.Initialize(licenseFilePath, licenseFilePwd);
            IsInTrialMode = ElmebexLicenseFile.IsDemo;
            TrialPeriod = IsInTrialMode ? ElmebexLicenseFile.DaysLeft : -1;
            TotalLicenses = ElmebexLicenseFile.FloatingUsersAllowed;

            if (IsInTrialMode)
            {
                labelActivatedMode.Visible = false;
                labelTotalNumberOfLicensesText.Visible = false;
                labelTotalNumberOfLicensesValue.Visible = false;
                labelTrialMode.Visible = true;
                labelTrialPeriod.Visible = true;
                labelDaysLeft.Visible = true;
                labelEvaluationDays.Visible = true;
                labelTrialPeriod.Text = TrialPeriod.ToString();
                btnUpgradeNumberOfAvailableLicenses.Visible = false;
                btnActivateTrialVersion.Visible = true;
                btnExtendTrialPeriod.Visible = true;
            }
            else
            {
                labelDaysLeft.Visible = false;
                labelTotalNumberOfLicensesText.Visible = true;
                labelActivatedMode.Visible = true;
                labelTrialMode.Visible = false;
                labelEvaluationDays.Visible = false;
                labelActivatedMode.Visible = true;
                btnUpgradeNumberOfAvailableLicenses.Visible = true;
                btnActivateTrialVersion.Visible = false;
                btnExtendTrialPeriod.Visible = false;
                labelTrialPeriod.Visible = false;
                labelTotalNumberOfLicensesValue.Text = TotalLicenses.ToString();
            }
        }

        private void btnUpgradeNumberOfAvailableLicenses_Click(object sender, System.EventArgs e)
        {
            if (radioButtonManual.Checked)
            {
                var dlg = new ManualActivation(ElmebexLicenseFile, VideoTriggerCodes.IncreaseNumberOfLicenses);
                dlg.ShowDialog();
                if (dlg.DialogResult == DialogResult.OK)
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
            else if (radioButtonOnline.Checked)
            {
                OnlineActivation dlg = new OnlineActivation(ElmebexLicenseFile, VideoTriggerCodes.IncreaseNumberOfLicenses, 6736);
                dlg.ShowDialog();
                if (dlg.DialogResult == DialogResult.OK)
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
        }

        private void btnExtendTrialPeriod_Click(object sender, System.EventArgs e)
        {
            if (radioButtonManual.Checked)
            {
                var dlg = new ManualActivation(ElmebexLicenseFile, VideoTriggerCodes.ExtendTrialPeriod);
                dlg.ShowDialog();
                if (dlg.DialogResult == DialogResult.OK)
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
            else if (radioButtonOnline.Checked)
            {
                MessageBox.Show(
                    Resources.OnlineUpgradeIsNotAvailableForExtendingTrialPeriod,
                    Resources.OnlineUpgradeIsNotAvailableForExtendingTrialPeriodTitle,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void btnActivateTrialVersion_Click(object sender, System.EventArgs e)
        {
            if (radioButtonManual.Checked)
            {
                var dlg = new ManualActivation(ElmebexLicenseFile, VideoTriggerCodes.ActivateFromDemo);
                dlg.ShowDialog();
                if (dlg.DialogResult == DialogResult.OK)
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
            else if (radioButtonOnline.Checked)
            {
                OnlineActivation dlg = new OnlineActivation(ElmebexLicenseFile, VideoTriggerCodes.ActivateFromDemo, 6736);
                dlg.ShowDialog();
                if (dlg.DialogResult == DialogResult.OK)
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
        }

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
            this.labelTrialMode = new System.Windows.Forms.Label();
            this.labelActivatedMode = new System.Windows.Forms.Label();
            this.labelEvaluationDays = new System.Windows.Forms.Label();
            this.labelTrialPeriod = new System.Windows.Forms.Label();
            this.labelDaysLeft = new System.Windows.Forms.Label();
            this.groupOnlineManual = new System.Windows.Forms.GroupBox();
            this.radioButtonManual = new System.Windows.Forms.RadioButton();
            this.radioButtonOnline = new System.Windows.Forms.RadioButton();
            this.btnActivateTrialVersion = new System.Windows.Forms.Button();
            this.btnExtendTrialPeriod = new System.Windows.Forms.Button();
            this.btnUpgradeNumberOfAvailableLicenses = new System.Windows.Forms.Button();
            this.labelTotalNumberOfLicensesText = new System.Windows.Forms.Label();
            this.labelTotalNumberOfLicensesValue = new System.Windows.Forms.Label();
            this.groupOnlineManual.SuspendLayout();
            this.SuspendLayout();
            this.labelTrialMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTrialMode.Location = new System.Drawing.Point(3, 9);
            this.labelTrialMode.Name = "labelTrialMode";
            this.labelTrialMode.Size = new System.Drawing.Size(475, 23);
            this.labelTrialMode.TabIndex = 0;
            this.labelTrialMode.Text = "The plugin is running in trial mode.";
            // 
            // labelActivatedMode
            // 
            this.labelActivatedMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelActivatedMode.Location = new System.Drawing.Point(3, 9);
            this.labelActivatedMode.Name = "labelActivatedMode";
            this.labelActivatedMode.Size = new System.Drawing.Size(347, 23);
            this.labelActivatedMode.TabIndex = 1;
            this.labelActivatedMode.Text = "The plugin is running in activated mode.";
            // 
            // labelEvaluationDays
            // 
            this.labelEvaluationDays.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelEvaluationDays.Location = new System.Drawing.Point(3, 47);
            this.labelEvaluationDays.Name = "labelEvaluationDays";
            this.labelEvaluationDays.Size = new System.Drawing.Size(140, 23);
            this.labelEvaluationDays.TabIndex = 2;
            this.labelEvaluationDays.Text = "Evaluation days left:";
            // 
            // labelTrialPeriod
            // 
            this.labelTrialPeriod.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTrialPeriod.Location = new System.Drawing.Point(132, 47);
            this.labelTrialPeriod.Name = "labelTrialPeriod";
            this.labelTrialPeriod.Size = new System.Drawing.Size(25, 23);
            this.labelTrialPeriod.TabIndex = 3;
            this.labelTrialPeriod.Text = "30";
            // 
            // labelDaysLeft
            // 
            this.labelDaysLeft.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDaysLeft.Location = new System.Drawing.Point(157, 47);
            this.labelDaysLeft.Name = "labelDaysLeft";
            this.labelDaysLeft.Size = new System.Drawing.Size(51, 23);
            this.labelDaysLeft.TabIndex = 4;
            this.labelDaysLeft.Text = "day(s).";
            // 
            // groupOnlineManual
            // 
            this.groupOnlineManual.Controls.Add(this.radioButtonManual);
            this.groupOnlineManual.Controls.Add(this.radioButtonOnline);
            this.groupOnlineManual.Location = new System.Drawing.Point(6, 68);
            this.groupOnlineManual.Name = "groupOnlineManual";
            this.groupOnlineManual.Size = new System.Drawing.Size(210, 63);
            this.groupOnlineManual.TabIndex = 5;
            this.groupOnlineManual.TabStop = false;
            // 
            // radioButtonManual
            // 
            this.radioButtonManual.Location = new System.Drawing.Point(7, 31);
            this.radioButtonManual.Name = "radioButtonManual";
            this.radioButtonManual.Size = new System.Drawing.Size(104, 24);
            this.radioButtonManual.TabIndex = 1;
            this.radioButtonManual.TabStop = true;
            this.radioButtonManual.Text = "Manual";
            this.radioButtonManual.UseVisualStyleBackColor = true;
            // 
            // radioButtonOnline
            // 
            this.radioButtonOnline.Location = new System.Drawing.Point(7, 10);
            this.radioButtonOnline.Name = "radioButtonOnline";
            this.radioButtonOnline.Size = new System.Drawing.Size(104, 24);
            this.radioButtonOnline.TabIndex = 0;
            this.radioButtonOnline.TabStop = true;
            this.radioButtonOnline.Text = "Online";
            this.radioButtonOnline.UseVisualStyleBackColor = true;
            // 
            // btnActivateTrialVersion
            // 
            this.btnActivateTrialVersion.Location = new System.Drawing.Point(6, 136);
            this.btnActivateTrialVersion.Name = "btnActivateTrialVersion";
            this.btnActivateTrialVersion.Size = new System.Drawing.Size(105, 38);
            this.btnActivateTrialVersion.TabIndex = 6;
            this.btnActivateTrialVersion.Text = "Activate Trial Version";
            this.btnActivateTrialVersion.UseVisualStyleBackColor = true;
            this.btnActivateTrialVersion.Click += new System.EventHandler(this.btnActivateTrialVersion_Click);
            // 
            // btnExtendTrialPeriod
            // 
            this.btnExtendTrialPeriod.Location = new System.Drawing.Point(117, 136);
            this.btnExtendTrialPeriod.Name = "btnExtendTrialPeriod";
            this.btnExtendTrialPeriod.Size = new System.Drawing.Size(105, 38);
            this.btnExtendTrialPeriod.TabIndex = 7;
            this.btnExtendTrialPeriod.Text = "Extend Trial Period";
            this.btnExtendTrialPeriod.UseVisualStyleBackColor = true;
            this.btnExtendTrialPeriod.Click += new System.EventHandler(this.btnExtendTrialPeriod_Click);
            // 
            // btnUpgradeNumberOfAvailableLicenses
            // 
            this.btnUpgradeNumberOfAvailableLicenses.Location = new System.Drawing.Point(76, 136);
            this.btnUpgradeNumberOfAvailableLicenses.Name = "btnUpgradeNumberOfAvailableLicenses";
            this.btnUpgradeNumberOfAvailableLicenses.Size = new System.Drawing.Size(105, 38);
            this.btnUpgradeNumberOfAvailableLicenses.TabIndex = 8;
            this.btnUpgradeNumberOfAvailableLicenses.Text = "Upgrade Number of Licenses";
            this.btnUpgradeNumberOfAvailableLicenses.UseVisualStyleBackColor = true;
            this.btnUpgradeNumberOfAvailableLicenses.Click += new System.EventHandler(this.btnUpgradeNumberOfAvailableLicenses_Click);
            // 
            // labelTotalNumberOfLicensesText
            // 
            this.labelTotalNumberOfLicensesText.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTotalNumberOfLicensesText.Location = new System.Drawing.Point(3, 28);
            this.labelTotalNumberOfLicensesText.Name = "labelTotalNumberOfLicensesText";
            this.labelTotalNumberOfLicensesText.Size = new System.Drawing.Size(178, 23);
            this.labelTotalNumberOfLicensesText.TabIndex = 9;
            this.labelTotalNumberOfLicensesText.Text = "Total number of licenses:";
            // 
            // labelTotalNumberOfLicensesValue
            // 
            this.labelTotalNumberOfLicensesValue.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTotalNumberOfLicensesValue.Location = new System.Drawing.Point(164, 28);
            this.labelTotalNumberOfLicensesValue.Name = "labelTotalNumberOfLicensesValue";
            this.labelTotalNumberOfLicensesValue.Size = new System.Drawing.Size(44, 23);
            this.labelTotalNumberOfLicensesValue.TabIndex = 10;
            this.labelTotalNumberOfLicensesValue.Text = "1";
            // 
            // LicenseActivationMainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(261, 190);
            this.Controls.Add(this.labelTotalNumberOfLicensesValue);
            this.Controls.Add(this.labelTotalNumberOfLicensesText);
            this.Controls.Add(this.labelTrialPeriod);
            this.Controls.Add(this.btnUpgradeNumberOfAvailableLicenses);
            this.Controls.Add(this.labelEvaluationDays);
            this.Controls.Add(this.labelDaysLeft);
            this.Controls.Add(this.btnExtendTrialPeriod);
            this.Controls.Add(this.btnActivateTrialVersion);
            this.Controls.Add(this.groupOnlineManual);
            this.Controls.Add(this.labelActivatedMode);
            this.Controls.Add(this.labelTrialMode);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "LicenseActivationMainForm";
            this.Text = "TorviTra License Upgrade";
            this.groupOnlineManual.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
