namespace TelmeVan.AccessUI
{
    partial class AlarmAckTrans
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

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this._timerBlink = new System.Windows.Forms.Timer(this.components);
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._timerRepeatSound = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // _timerBlink
            // 
            this._timerBlink.Enabled = true;
            this._timerBlink.Interval = 750;
            this._timerBlink.Tick += new System.EventHandler(this._timerBlink_Tick);
            // 
            // _timerRepeatSound
            // 
            this._timerRepeatSound.Enabled = true;
            this._timerRepeatSound.Interval = 1000;
            this._timerRepeatSound.Tick += new System.EventHandler(this._timerRepeatSound_Tick);
            // 
            // AlarmAckTrans
            // 
            this.ClientSize = new System.Drawing.Size(981, 271);
            this._helpProvider.SetHelpKeyword(this, "MntrCntrl_Understanding_Alarm_Acknowledg.htm");
            this._helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = "AlarmAckTrans";
            this._helpProvider.SetShowHelp(this, true);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.AlarmAckTrans_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.AlarmAckTrans_FormClosed);
            this.Load += new System.EventHandler(this.AlarmAckTrans_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Timer _timerBlink;
        private System.Windows.Forms.HelpProvider _helpProvider;
        private System.Windows.Forms.Timer _timerRepeatSound;
    }
}
