namespace XPressEntryWeb
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmXPEWeb : System.Windows.Forms.Form
    {
        #region Windows Form Designer generated code

        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            pbXPEWeb = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)pbXPEWeb).BeginInit();
            SuspendLayout();
            // 
            // pbXPEWeb
            // 
            pbXPEWeb.Dock = System.Windows.Forms.DockStyle.Fill;
            pbXPEWeb.Image = My.Resources.Resources.xpe;
            pbXPEWeb.Location = new System.Drawing.Point(0, 0);
            pbXPEWeb.Name = "pbXPEWeb";
            pbXPEWeb.Size = new System.Drawing.Size(491, 66);
            pbXPEWeb.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            pbXPEWeb.TabIndex = 0;
            pbXPEWeb.TabStop = false;
            // 
            // frmXPEWeb
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(491, 66);
            Controls.Add(pbXPEWeb);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            Name = "frmXPEWeb";
            Text = "Form1";
            ((System.ComponentModel.ISupportInitialize)pbXPEWeb).EndInit();
            ResumeLayout(false);
        }

        #endregion

        internal virtual System.Windows.Forms.PictureBox pbXPEWeb
        {
            get
            {
                return _pbXPEWeb;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _pbXPEWeb = value;
            }
        }
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("pbXPEWeb")]
        private System.Windows.Forms.PictureBox _pbXPEWeb;
    }
}
