namespace TelmeVan.AccessUI.OtherDialogs
{
    partial class GatewayLinkDialog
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GatewayLinkDialog));
            this._labelInstructions = new System.Windows.Forms.Label();
            this._buttonEnd = new System.Windows.Forms.Button();
            this._timerCountdown = new System.Windows.Forms.Timer(this.components);
            this._labelCountdown = new System.Windows.Forms.Label();
            this._labelHeader = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // _labelInstructions
            // 
            this._labelInstructions.AutoSize = true;
            this._labelInstructions.Location = new System.Drawing.Point(27, 45);
            this._labelInstructions.MaximumSize = new System.Drawing.Size(450, 0);
            this._labelInstructions.Name = "_labelInstructions";
            this._labelInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this._labelInstructions.Size = new System.Drawing.Size(416, 143);
            this._labelInstructions.TabIndex = 0;
            this._labelInstructions.Text = resources.GetString("_labelInstructions.Text");
            // 
            // _buttonEnd
            // 
            this._buttonEnd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonEnd.Location = new System.Drawing.Point(403, 209);
            this._buttonEnd.Name = "_buttonEnd";
            this._buttonEnd.Size = new System.Drawing.Size(75, 23);
            this._buttonEnd.TabIndex = 1;
            this._buttonEnd.Text = "End";
            this._buttonEnd.UseVisualStyleBackColor = true;
            this._buttonEnd.Click += new System.EventHandler(this._buttonEnd_Click);
            // 
            // _timerCountdown
            // 
            this._timerCountdown.Interval = 1000;
            this._timerCountdown.Tick += new System.EventHandler(this._timerCountdown_Tick);
            // 
            // _labelCountdown
            // 
            this._labelCountdown.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this._labelCountdown.AutoSize = true;
            this._labelCountdown.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._labelCountdown.Location = new System.Drawing.Point(98, 209);
            this._labelCountdown.Name = "_labelCountdown";
            this._labelCountdown.Size = new System.Drawing.Size(204, 20);
            this._labelCountdown.TabIndex = 2;
            this._labelCountdown.Text = "Link Time Remaining: 00:00";
            // 
            // _labelHeader
            // 
            this._labelHeader.AutoSize = true;
            this._labelHeader.ForeColor = System.Drawing.Color.MidnightBlue;
            this._labelHeader.Location = new System.Drawing.Point(12, 9);
            this._labelHeader.MaximumSize = new System.Drawing.Size(495, 0);
            this._labelHeader.Name = "_labelHeader";
            this._labelHeader.Size = new System.Drawing.Size(314, 26);
            this._labelHeader.TabIndex = 3;
            this._labelHeader.Text = "Follow the steps listed below to link your ENGAGE Lock. \r\nTo stop the link process at any time click End or close this dialog.";
            // 
            // GatewayLinkDialog
            // 
            this.AcceptButton = this._buttonEnd;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(490, 244);
            this.Controls.Add(this._labelHeader);
            this.Controls.Add(this._labelCountdown);
            this.Controls.Add(this._buttonEnd);
            this.Controls.Add(this._labelInstructions);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "GatewayLinkDialog";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Gateway Link";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.GatewayLinkDialog_FormClosing);
            this.Load += new System.EventHandler(this.GatewayLinkDialog_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label _labelInstructions;
        private System.Windows.Forms.Button _buttonEnd;
        private System.Windows.Forms.Timer _timerCountdown;
        private System.Windows.Forms.Label _labelCountdown;
        private System.Windows.Forms.Label _labelHeader;
    }
}
