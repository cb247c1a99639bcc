/*
 * Extends the lookup action control with two radio buttons that choose whether monitor point
 * groups are masked or unmasked. The base class's combo box holds the command, and
 * MonitorPointCommand reads and writes its selected value as a short. The selection hook shows the
 * radio buttons only for the override command. For any other command it hides them and resets them
 * to mask-all. Mask turns the checked button into 1 or 0 for the caller.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access;

namespace TelmeVan.AccessUI.Controls
{
    public class ActionMonitorPointGroup : TelmeVan.AccessUI.Controls.ActionLookupControl
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.RadioButton _RadioButtonUnmaskAllPoints;
        private System.Windows.Forms.RadioButton _RadioButtonMaskAllPoints;

        private const short OVERRIDE_COMMAND = 2;	//  Group Always Override Command

        private const short UNMASK_ALL = 0;		//  Unmask all any monitor point groups that are masked under this host
        private const short MASK_ALL = 1;		//  mask all any monitor point groups that are unmasked under this host

        public ActionMonitorPointGroup()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Returns MASK_ALL (1) when the mask button is checked and UNMASK_ALL (0) otherwise, so a
        /// hidden pair still yields 1 after a non-override command resets it. The setter treats any
        /// nonzero value as mask: 1 or 5 check mask, while 0 checks unmask.
        /// </summary>
        public short Mask
        {
            get
            {
                short retVal = -1;
                if (_RadioButtonMaskAllPoints.Checked)
                {
                    retVal = MASK_ALL;
                }
                else
                {
                    retVal = UNMASK_ALL;
                }
                return retVal;
            }
            set
            {
                if (Convert.ToBoolean(value))
                {
                    _RadioButtonMaskAllPoints.Checked = true;
                    _RadioButtonUnmaskAllPoints.Checked = false;
                    return;
                }
                else
                {
                    _RadioButtonMaskAllPoints.Checked = false;
                    _RadioButtonUnmaskAllPoints.Checked = true;
                }
            }
        }
        /// <summary>
        /// Returns -1 when nothing is selected. The setter selects the item whose value matches; if
        /// none matches and the list is not empty, it selects the first item instead, so a value of
        /// 99 absent from the list falls back to index 0.
        /// </summary>
        public short MonitorPointCommand
        {
            get
            {
                if( _ComboBoxLookup.SelectedValue != null)
                {
                    return Convert.ToInt16(_ComboBoxLookup.SelectedValue);
                }
                return -1;
            }
            set
            {
                _ComboBoxLookup.SelectedValue = value;
                if (_ComboBoxLookup.SelectedValue == null &&
                    _ComboBoxLookup.Items.Count > 0)
                {
                    _ComboBoxLookup.SelectedIndex = 0;
                }
            }
        }

        #region Event Handlers

        /// <summary>
        /// Convert.ToInt16 turns a null selection into 0, which is not OVERRIDE_COMMAND, so with
        /// nothing selected the buttons are hidden and reset to mask.
        /// </summary>
        protected override void HandleSelectedIndexChanged()
        {
            int selectedCommand = Convert.ToInt16(_ComboBoxLookup.SelectedValue);
            if ( selectedCommand == OVERRIDE_COMMAND)
            {
                _RadioButtonMaskAllPoints.Visible = true;
                _RadioButtonUnmaskAllPoints.Visible = true;
            }
            else
            {
                _RadioButtonMaskAllPoints.Visible = false;
                _RadioButtonUnmaskAllPoints.Visible = false;
                _RadioButtonMaskAllPoints.Checked = true;
                _RadioButtonUnmaskAllPoints.Checked = false;
            }
        }

        #endregion

        #region Component Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionMonitorPointGroup));
			this._RadioButtonMaskAllPoints = new System.Windows.Forms.RadioButton();
			this._RadioButtonUnmaskAllPoints = new System.Windows.Forms.RadioButton();
			this._GroupBoxCommand.SuspendLayout();
			this.SuspendLayout();
			// 
			// _ComboBoxLookup
			// 
			resources.ApplyResources(this._ComboBoxLookup, "_ComboBoxLookup");
			this._ToolTip.SetToolTip(this._ComboBoxLookup, resources.GetString("_ComboBoxLookup.ToolTip"));
			// 
			// _GroupBoxCommand
			// 
			resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
			this._GroupBoxCommand.Controls.Add(this._RadioButtonUnmaskAllPoints);
			this._GroupBoxCommand.Controls.Add(this._RadioButtonMaskAllPoints);
			this._ToolTip.SetToolTip(this._GroupBoxCommand, resources.GetString("_GroupBoxCommand.ToolTip"));
			this._GroupBoxCommand.Controls.SetChildIndex(this._RadioButtonMaskAllPoints, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._ButtonExecute, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._ComboBoxLookup, 0);
			this._GroupBoxCommand.Controls.SetChildIndex(this._RadioButtonUnmaskAllPoints, 0);
			// 
			// _ButtonExecute
			// 
			resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
			this._ToolTip.SetToolTip(this._ButtonExecute, resources.GetString("_ButtonExecute.ToolTip"));
			// 
			// _RadioButtonMaskAllPoints
			// 
			resources.ApplyResources(this._RadioButtonMaskAllPoints, "_RadioButtonMaskAllPoints");
			this._RadioButtonMaskAllPoints.Checked = true;
			this._RadioButtonMaskAllPoints.Name = "_RadioButtonMaskAllPoints";
			this._RadioButtonMaskAllPoints.TabStop = true;
			this._ToolTip.SetToolTip(this._RadioButtonMaskAllPoints, resources.GetString("_RadioButtonMaskAllPoints.ToolTip"));
			this._RadioButtonMaskAllPoints.UseVisualStyleBackColor = true;
			// 
			// _RadioButtonUnmaskAllPoints
			// 
			resources.ApplyResources(this._RadioButtonUnmaskAllPoints, "_RadioButtonUnmaskAllPoints");
			this._RadioButtonUnmaskAllPoints.Name = "_RadioButtonUnmaskAllPoints";
			this._ToolTip.SetToolTip(this._RadioButtonUnmaskAllPoints, resources.GetString("_RadioButtonUnmaskAllPoints.ToolTip"));
			this._RadioButtonUnmaskAllPoints.UseVisualStyleBackColor = true;
			// 
			// ActionMonitorPointGroup
			// 
			resources.ApplyResources(this, "$this");
			this.Name = "ActionMonitorPointGroup";
			this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
			this._GroupBoxCommand.ResumeLayout(false);
			this._GroupBoxCommand.PerformLayout();
			this.ResumeLayout(false);
        }
        #endregion
    }
}
