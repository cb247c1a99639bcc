using System.ComponentModel;
using System.Resources;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Controls
{
	public partial class ActionElevatorFloor
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.GroupBox grpTurnOnTurnOff;
		private System.Windows.Forms.RadioButton _radioTurnOff;
		private System.Windows.Forms.RadioButton _radioTurnOn;
		private System.Windows.Forms.RadioButton _radioPulse;
		private System.Windows.Forms.RadioButton _radioReturnToNormal;

		#region Windows Form Designer generated code

		///<summary>
		///Clean up any resources being used.
		///</summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		// Required method for Designer support - do not modify 
		// the contents of this method with the code editor.
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionElevatorFloor));
			this._radioTurnOn = new System.Windows.Forms.RadioButton();
			this._radioTurnOff = new System.Windows.Forms.RadioButton();
			this.grpTurnOnTurnOff = new System.Windows.Forms.GroupBox();
			this._radioReturnToNormal = new System.Windows.Forms.RadioButton();
			this._radioPulse = new System.Windows.Forms.RadioButton();
			this._GroupBoxCommand.SuspendLayout();
			this.grpTurnOnTurnOff.SuspendLayout();
			this.SuspendLayout();
			// 
			// _GroupBoxCommand
			// 
			resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
			this._GroupBoxCommand.Controls.Add(this.grpTurnOnTurnOff);
			this._ToolTip.SetToolTip(this._GroupBoxCommand, resources.GetString("_GroupBoxCommand.ToolTip"));
			this._GroupBoxCommand.Controls.SetChildIndex(this.grpTurnOnTurnOff, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
			// 
			// _ButtonExecute
			// 
			resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
			this._ToolTip.SetToolTip(this._ButtonExecute, resources.GetString("_ButtonExecute.ToolTip"));
			// 
			// _radioTurnOn
			// 
			resources.ApplyResources(this._radioTurnOn, "_radioTurnOn");
			this._radioTurnOn.Checked = true;
			this._radioTurnOn.Name = "_radioTurnOn";
			this._radioTurnOn.TabStop = true;
			this._ToolTip.SetToolTip(this._radioTurnOn, resources.GetString("_radioTurnOn.ToolTip"));
			this._radioTurnOn.UseVisualStyleBackColor = true;
			// 
			// _radioTurnOff
			// 
			resources.ApplyResources(this._radioTurnOff, "_radioTurnOff");
			this._radioTurnOff.Name = "_radioTurnOff";
			this._radioTurnOff.TabStop = true;
			this._ToolTip.SetToolTip(this._radioTurnOff, resources.GetString("_radioTurnOff.ToolTip"));
			this._radioTurnOff.UseVisualStyleBackColor = true;
			// 
			// grpTurnOnTurnOff
			// 
			resources.ApplyResources(this.grpTurnOnTurnOff, "grpTurnOnTurnOff");
			this.grpTurnOnTurnOff.Controls.Add(this._radioReturnToNormal);
			this.grpTurnOnTurnOff.Controls.Add(this._radioPulse);
			this.grpTurnOnTurnOff.Controls.Add(this._radioTurnOff);
			this.grpTurnOnTurnOff.Controls.Add(this._radioTurnOn);
			this.grpTurnOnTurnOff.Name = "grpTurnOnTurnOff";
			this.grpTurnOnTurnOff.TabStop = false;
			this._ToolTip.SetToolTip(this.grpTurnOnTurnOff, resources.GetString("grpTurnOnTurnOff.ToolTip"));
			// 
			// _radioReturnToNormal
			// 
			resources.ApplyResources(this._radioReturnToNormal, "_radioReturnToNormal");
			this._radioReturnToNormal.Name = "_radioReturnToNormal";
			this._radioReturnToNormal.TabStop = true;
			this._ToolTip.SetToolTip(this._radioReturnToNormal, resources.GetString("_radioReturnToNormal.ToolTip"));
			this._radioReturnToNormal.UseVisualStyleBackColor = true;
			// 
			// _radioPulse
			// 
			resources.ApplyResources(this._radioPulse, "_radioPulse");
			this._radioPulse.Name = "_radioPulse";
			this._radioPulse.TabStop = true;
			this._ToolTip.SetToolTip(this._radioPulse, resources.GetString("_radioPulse.ToolTip"));
			this._radioPulse.UseVisualStyleBackColor = true;
			// 
			// ActionElevatorFloor
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "ActionElevatorFloor";
			this.ShowExecuteButton = true;
			this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
			this._GroupBoxCommand.ResumeLayout(false);
			this.grpTurnOnTurnOff.ResumeLayout(false);
			this.grpTurnOnTurnOff.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
