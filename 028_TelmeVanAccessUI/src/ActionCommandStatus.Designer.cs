namespace TelmeVan.AccessUI
{
    partial class ActionCommandStatus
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionCommandStatus));
            this._ListViewCommandStatuses = new System.Windows.Forms.ListView();
            this._ColumnHeaderController = new System.Windows.Forms.ColumnHeader();
            this._ColumnHeaderComputer = new System.Windows.Forms.ColumnHeader();
            this._ColumnHeaderStatus = new System.Windows.Forms.ColumnHeader();
            this._ButtonOk = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // _ListViewCommandStatuses
            // 
            this._ListViewCommandStatuses.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this._ColumnHeaderController,
            this._ColumnHeaderComputer,
            this._ColumnHeaderStatus});
            this._ListViewCommandStatuses.HideSelection = false;
            resources.ApplyResources(this._ListViewCommandStatuses, "_ListViewCommandStatuses");
            this._ListViewCommandStatuses.MultiSelect = false;
            this._ListViewCommandStatuses.Name = "_ListViewCommandStatuses";
            this._ListViewCommandStatuses.UseCompatibleStateImageBehavior = false;
            this._ListViewCommandStatuses.View = System.Windows.Forms.View.Details;
            // 
            // _ColumnHeaderController
            // 
            resources.ApplyResources(this._ColumnHeaderController, "_ColumnHeaderController");
            // 
            // _ColumnHeaderComputer
            // 
            resources.ApplyResources(this._ColumnHeaderComputer, "_ColumnHeaderComputer");
            // 
            // _ColumnHeaderStatus
            // 
            resources.ApplyResources(this._ColumnHeaderStatus, "_ColumnHeaderStatus");
            // 
            // _ButtonOk
            // 
            this._ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this._ButtonOk, "_ButtonOk");
            this._ButtonOk.Name = "_ButtonOk";
            this._ButtonOk.UseVisualStyleBackColor = true;
            // 
            // ActionCommandStatus
            // 
            this.AcceptButton = this._ButtonOk;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._ButtonOk);
            this.Controls.Add(this._ListViewCommandStatuses);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ActionCommandStatus";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ListView _ListViewCommandStatuses;
        private System.Windows.Forms.Button _ButtonOk;
        private System.Windows.Forms.ColumnHeader _ColumnHeaderController;
        private System.Windows.Forms.ColumnHeader _ColumnHeaderComputer;
        private System.Windows.Forms.ColumnHeader _ColumnHeaderStatus;
    }
}
