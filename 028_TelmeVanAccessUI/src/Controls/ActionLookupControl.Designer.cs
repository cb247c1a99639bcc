namespace TelmeVan.AccessUI.Controls
{
    partial class ActionLookupControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionLookupControl));
            this._LabelCommand = new System.Windows.Forms.Label();
            this._ComboBoxLookup = new System.Windows.Forms.ComboBox();
            this._GroupBoxCommand.SuspendLayout();
            this.SuspendLayout();
            // 
            // _GroupBoxCommand
            // 
            this._GroupBoxCommand.BackColor = System.Drawing.Color.Transparent;
            this._GroupBoxCommand.Controls.Add(this._LabelCommand);
            this._GroupBoxCommand.Controls.Add(this._ComboBoxLookup);
            resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
            this._GroupBoxCommand.Controls.SetChildIndex(this._ComboBoxLookup, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._LabelCommand, 0);
            // 
            // _ButtonExecute
            // 
            resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
            // 
            // _LabelCommand
            // 
            resources.ApplyResources(this._LabelCommand, "_LabelCommand");
            this._LabelCommand.Name = "_LabelCommand";
            // 
            // _ComboBoxLookup
            // 
            this._ComboBoxLookup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxLookup.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxLookup, "_ComboBoxLookup");
            this._ComboBoxLookup.Name = "_ComboBoxLookup";
            this._ComboBoxLookup.SelectedIndexChanged += new System.EventHandler(this._ComboBoxLookup_SelectedIndexChanged);
            // 
            // ActionLookupControl
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "ActionLookupControl";
            this.ShowExecuteButton = true;
            this._GroupBoxCommand.ResumeLayout(false);
            this._GroupBoxCommand.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Label _LabelCommand;
        protected System.Windows.Forms.ComboBox _ComboBoxLookup;
    }
}
