namespace TelmeVan.AccessUI.OtherDialogs
{
    partial class OfflineLockFirmwareUpdateDialog
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OfflineLockFirmwareUpdateDialog));
            this._toolTipLocksEnabled = new System.Windows.Forms.ToolTip(this.components);
            this._labelFirmwareFileInstructions = new System.Windows.Forms.Label();
            this._buttonOk = new System.Windows.Forms.Button();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._labelInstructions = new System.Windows.Forms.Label();
            this._radioButtonEnable = new System.Windows.Forms.RadioButton();
            this._radioButtonDisable = new System.Windows.Forms.RadioButton();
            this._labelLockCounts = new System.Windows.Forms.Label();
            this._pnlTargetInfo = new System.Windows.Forms.Panel();
            this._lTarget = new TelmeVan.BusinessObject.Designer.Label();
            this._lFirmwareTarget = new TelmeVan.BusinessObject.Designer.Label();
            this._pnlTargetInfo.SuspendLayout();
            this.SuspendLayout();
            // 
            // _toolTipLocksEnabled
            // 
            this._toolTipLocksEnabled.AutoPopDelay = 8000;
            this._toolTipLocksEnabled.InitialDelay = 500;
            this._toolTipLocksEnabled.ReshowDelay = 100;
            // 
            // _labelFirmwareFileInstructions
            // 
            this._labelFirmwareFileInstructions.Dock = System.Windows.Forms.DockStyle.Top;
            this._labelFirmwareFileInstructions.Location = new System.Drawing.Point(10, 64);
            this._labelFirmwareFileInstructions.Name = "_labelFirmwareFileInstructions";
            this._labelFirmwareFileInstructions.Size = new System.Drawing.Size(312, 120);
            this._labelFirmwareFileInstructions.TabIndex = 7;
            this._labelFirmwareFileInstructions.Text = resources.GetString("_labelFirmwareFileInstructions.Text");
            // 
            // _buttonOk
            // 
            this._buttonOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonOk.Location = new System.Drawing.Point(166, 388);
            this._buttonOk.Name = "_buttonOk";
            this._buttonOk.Size = new System.Drawing.Size(75, 23);
            this._buttonOk.TabIndex = 11;
            this._buttonOk.Text = "Ok";
            this._buttonOk.UseVisualStyleBackColor = true;
            this._buttonOk.Click += new System.EventHandler(this._buttonOk_Click);
            // 
            // _buttonCancel
            // 
            this._buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._buttonCancel.Location = new System.Drawing.Point(247, 388);
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.Size = new System.Drawing.Size(75, 23);
            this._buttonCancel.TabIndex = 12;
            this._buttonCancel.Text = "Cancel";
            this._buttonCancel.UseVisualStyleBackColor = true;
            this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
            // 
            // _labelInstructions
            // 
            this._labelInstructions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this._labelInstructions.Location = new System.Drawing.Point(16, 314);
            this._labelInstructions.Margin = new System.Windows.Forms.Padding(10);
            this._labelInstructions.Name = "_labelInstructions";
            this._labelInstructions.Size = new System.Drawing.Size(306, 61);
            this._labelInstructions.TabIndex = 13;
            this._labelInstructions.Text = resources.GetString("_labelInstructions.Text");
            // 
            // _radioButtonEnable
            // 
            this._radioButtonEnable.AutoSize = true;
            this._radioButtonEnable.Location = new System.Drawing.Point(64, 257);
            this._radioButtonEnable.Name = "_radioButtonEnable";
            this._radioButtonEnable.Size = new System.Drawing.Size(58, 17);
            this._radioButtonEnable.TabIndex = 15;
            this._radioButtonEnable.TabStop = true;
            this._radioButtonEnable.Text = "Enable";
            this._radioButtonEnable.UseVisualStyleBackColor = true;
            // 
            // _radioButtonDisable
            // 
            this._radioButtonDisable.AutoSize = true;
            this._radioButtonDisable.Location = new System.Drawing.Point(64, 280);
            this._radioButtonDisable.Name = "_radioButtonDisable";
            this._radioButtonDisable.Size = new System.Drawing.Size(60, 17);
            this._radioButtonDisable.TabIndex = 16;
            this._radioButtonDisable.TabStop = true;
            this._radioButtonDisable.Text = "Disable";
            this._radioButtonDisable.UseVisualStyleBackColor = true;
            // 
            // _labelLockCounts
            // 
            this._labelLockCounts.AutoSize = true;
            this._labelLockCounts.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._labelLockCounts.ForeColor = System.Drawing.Color.DarkRed;
            this._labelLockCounts.Location = new System.Drawing.Point(35, 208);
            this._labelLockCounts.MaximumSize = new System.Drawing.Size(400, 0);
            this._labelLockCounts.Name = "_labelLockCounts";
            this._labelLockCounts.Size = new System.Drawing.Size(68, 13);
            this._labelLockCounts.TabIndex = 14;
            this._labelLockCounts.Text = "[placeholder]";
            // 
            // _pnlTargetInfo
            // 
            this._pnlTargetInfo.Controls.Add(this._lTarget);
            this._pnlTargetInfo.Controls.Add(this._lFirmwareTarget);
            this._pnlTargetInfo.Dock = System.Windows.Forms.DockStyle.Top;
            this._pnlTargetInfo.Location = new System.Drawing.Point(10, 10);
            this._pnlTargetInfo.Name = "_pnlTargetInfo";
            this._pnlTargetInfo.Size = new System.Drawing.Size(312, 54);
            this._pnlTargetInfo.TabIndex = 19;
            // 
            // _lTarget
            // 
            this._lTarget.Dock = System.Windows.Forms.DockStyle.Fill;
            this._lTarget.FontColor = System.Drawing.SystemColors.ControlText;
            this._lTarget.Image = null;
            this._lTarget.IsBindable = true;
            this._lTarget.IsBounded = false;
            this._lTarget.IsDirty = false;
            this._lTarget.Location = new System.Drawing.Point(86, 0);
            this._lTarget.Margin = new System.Windows.Forms.Padding(10);
            this._lTarget.MaskType = TelmeVan.BusinessObject.Utilities.Masking.MaskType.None;
            this._lTarget.Name = "_lTarget";
            this._lTarget.Relation = "?";
            this._lTarget.RelTreeNode = null;
            this._lTarget.Size = new System.Drawing.Size(226, 54);
            this._lTarget.TabIndex = 20;
            this._lTarget.Text = "[Placeholder]";
            // 
            // _lFirmwareTarget
            // 
            this._lFirmwareTarget.AutoSize = true;
            this._lFirmwareTarget.Dock = System.Windows.Forms.DockStyle.Left;
            this._lFirmwareTarget.FontColor = System.Drawing.SystemColors.ControlText;
            this._lFirmwareTarget.Image = null;
            this._lFirmwareTarget.IsBindable = true;
            this._lFirmwareTarget.IsBounded = false;
            this._lFirmwareTarget.IsDirty = false;
            this._lFirmwareTarget.Location = new System.Drawing.Point(0, 0);
            this._lFirmwareTarget.MaskType = TelmeVan.BusinessObject.Utilities.Masking.MaskType.None;
            this._lFirmwareTarget.Name = "_lFirmwareTarget";
            this._lFirmwareTarget.Relation = "?";
            this._lFirmwareTarget.RelTreeNode = null;
            this._lFirmwareTarget.Size = new System.Drawing.Size(86, 13);
            this._lFirmwareTarget.TabIndex = 19;
            this._lFirmwareTarget.Text = "Firmware Target:";
            // 
            // OfflineLockFirmwareUpdateDialog
            // 
            this.AcceptButton = this._buttonOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._buttonCancel;
            this.ClientSize = new System.Drawing.Size(332, 424);
            this.Controls.Add(this._labelFirmwareFileInstructions);
            this.Controls.Add(this._pnlTargetInfo);
            this.Controls.Add(this._radioButtonEnable);
            this.Controls.Add(this._radioButtonDisable);
            this.Controls.Add(this._labelLockCounts);
            this.Controls.Add(this._buttonOk);
            this.Controls.Add(this._buttonCancel);
            this.Controls.Add(this._labelInstructions);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OfflineLockFirmwareUpdateDialog";
            this.Padding = new System.Windows.Forms.Padding(10);
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Offline Lock Firmware Update";
            this._pnlTargetInfo.ResumeLayout(false);
            this._pnlTargetInfo.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ToolTip _toolTipLocksEnabled;
        private System.Windows.Forms.Label _labelFirmwareFileInstructions;
        private System.Windows.Forms.Button _buttonOk;
        private System.Windows.Forms.Button _buttonCancel;
        private System.Windows.Forms.Label _labelInstructions;
        private System.Windows.Forms.RadioButton _radioButtonEnable;
        private System.Windows.Forms.RadioButton _radioButtonDisable;
        private System.Windows.Forms.Label _labelLockCounts;
        private System.Windows.Forms.Panel _pnlTargetInfo;
        private TelmeVan.BusinessObject.Designer.Label _lTarget;
        private TelmeVan.BusinessObject.Designer.Label _lFirmwareTarget;
    }
}
