namespace TelmeVan.AccessUI.Controls
{
    partial class ActionMaskControl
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionMaskControl));
            this._RadioButtonSetMask = new System.Windows.Forms.RadioButton();
            this._RadioButtonClearMask = new System.Windows.Forms.RadioButton();
            this._GroupBoxCommand.SuspendLayout();
            this.SuspendLayout();
            // 
            // _GroupBoxCommand
            // 
            resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
            this._GroupBoxCommand.BackColor = System.Drawing.Color.Transparent;
            this._GroupBoxCommand.Controls.Add(this._RadioButtonSetMask);
            this._GroupBoxCommand.Controls.Add(this._RadioButtonClearMask);
            this._ToolTip.SetToolTip(this._GroupBoxCommand, resources.GetString("_GroupBoxCommand.ToolTip"));
            this._GroupBoxCommand.Controls.SetChildIndex(this._RadioButtonClearMask, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
            this._GroupBoxCommand.Controls.SetChildIndex(this._RadioButtonSetMask, 0);
            // 
            // _ButtonExecute
            // 
            resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
            this._ToolTip.SetToolTip(this._ButtonExecute, resources.GetString("_ButtonExecute.ToolTip"));
            // 
            // _RadioButtonSetMask
            // 
            resources.ApplyResources(this._RadioButtonSetMask, "_RadioButtonSetMask");
            this._RadioButtonSetMask.Checked = true;
            this._RadioButtonSetMask.Name = "_RadioButtonSetMask";
            this._RadioButtonSetMask.TabStop = true;
            this._ToolTip.SetToolTip(this._RadioButtonSetMask, resources.GetString("_RadioButtonSetMask.ToolTip"));
            this._RadioButtonSetMask.UseVisualStyleBackColor = true;
            // 
            // _RadioButtonClearMask
            // 
            resources.ApplyResources(this._RadioButtonClearMask, "_RadioButtonClearMask");
            this._RadioButtonClearMask.Name = "_RadioButtonClearMask";
            this._ToolTip.SetToolTip(this._RadioButtonClearMask, resources.GetString("_RadioButtonClearMask.ToolTip"));
            this._RadioButtonClearMask.UseVisualStyleBackColor = true;
            // 
            // ActionMaskControl
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "ActionMaskControl";
            this.ShowExecuteButton = true;
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this._GroupBoxCommand.ResumeLayout(false);
            this._GroupBoxCommand.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
        private System.Windows.Forms.RadioButton _RadioButtonSetMask;
        private System.Windows.Forms.RadioButton _RadioButtonClearMask;
    }
}
