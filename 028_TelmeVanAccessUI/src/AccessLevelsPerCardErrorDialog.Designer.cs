namespace TelmeVan.AccessUI
{
    partial class AccessLevelsPerCardErrorDialog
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AccessLevelsPerCardErrorDialog));
            this._ListViewCards = new System.Windows.Forms.ListView();
            this._ColumnHeaderPanel = new System.Windows.Forms.ColumnHeader();
            this._ColumnHeaderNumberForPanel = new System.Windows.Forms.ColumnHeader();
            this._ColumnHeaderNumAccessLevels = new System.Windows.Forms.ColumnHeader();
            this._LabelDetails = new System.Windows.Forms.Label();
            this._LablePossibleSolutions = new System.Windows.Forms.Label();
            this._ButtonOk = new System.Windows.Forms.Button();
            this._ColumnHeaderCardDatabase = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // _ListViewCards
            // 
            resources.ApplyResources(this._ListViewCards, "_ListViewCards");
            this._ListViewCards.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this._ColumnHeaderPanel,
            this._ColumnHeaderCardDatabase,
            this._ColumnHeaderNumberForPanel,
            this._ColumnHeaderNumAccessLevels});
            this._ListViewCards.Name = "_ListViewCards";
            this._ListViewCards.UseCompatibleStateImageBehavior = false;
            this._ListViewCards.View = System.Windows.Forms.View.Details;
            // 
            // _ColumnHeaderPanel
            // 
            resources.ApplyResources(this._ColumnHeaderPanel, "_ColumnHeaderPanel");
            // 
            // _ColumnHeaderNumberForPanel
            // 
            resources.ApplyResources(this._ColumnHeaderNumberForPanel, "_ColumnHeaderNumberForPanel");
            // 
            // _ColumnHeaderNumAccessLevels
            // 
            resources.ApplyResources(this._ColumnHeaderNumAccessLevels, "_ColumnHeaderNumAccessLevels");
            // 
            // _LabelDetails
            // 
            resources.ApplyResources(this._LabelDetails, "_LabelDetails");
            this._LabelDetails.Name = "_LabelDetails";
            // 
            // _LablePossibleSolutions
            // 
            resources.ApplyResources(this._LablePossibleSolutions, "_LablePossibleSolutions");
            this._LablePossibleSolutions.Name = "_LablePossibleSolutions";
            // 
            // _ButtonOk
            // 
            resources.ApplyResources(this._ButtonOk, "_ButtonOk");
            this._ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._ButtonOk.Name = "_ButtonOk";
            this._ButtonOk.UseVisualStyleBackColor = true;
            // 
            // _ColumnHeaderCardDatabase
            // 
            resources.ApplyResources(this._ColumnHeaderCardDatabase, "_ColumnHeaderCardDatabase");
            // 
            // AccessLevelsPerCardErrorDialog
            // 
            this.AcceptButton = this._ButtonOk;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._ListViewCards);
            this.Controls.Add(this._ButtonOk);
            this.Controls.Add(this._LablePossibleSolutions);
            this.Controls.Add(this._LabelDetails);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "AccessLevelsPerCardErrorDialog";
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.ListView _ListViewCards;
        private System.Windows.Forms.ColumnHeader _ColumnHeaderPanel;
        private System.Windows.Forms.ColumnHeader _ColumnHeaderNumAccessLevels;
        private System.Windows.Forms.Label _LabelDetails;
        private System.Windows.Forms.Label _LablePossibleSolutions;
        private System.Windows.Forms.Button _ButtonOk;
        private System.Windows.Forms.ColumnHeader _ColumnHeaderNumberForPanel;
        private System.Windows.Forms.ColumnHeader _ColumnHeaderCardDatabase;
    }
}
