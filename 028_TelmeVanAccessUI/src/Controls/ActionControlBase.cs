/*
 * Base panel for action settings: a group box holding an execute button, plus a tooltip for
 * derived panels. ShowExecuteButton and TextGroupBox are kept in fields and pushed to the controls
 * only in the designer or when Load fires. Derived classes override InitializeControl to fill
 * their data and ValidateValues to check input, which runs whenever focus leaves the group box.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
namespace TelmeVan.AccessUI.Controls
{
	/// <summary>
	/// Base class for action configurations
	/// </summary>
	public class ActionControlBase : UserControl
    {
        private bool _ShowExecuteButton;
        protected System.Windows.Forms.GroupBox _GroupBoxCommand;
        protected System.Windows.Forms.Button _ButtonExecute;
        private string _GroupBoxCommandText;
        private bool _EnableAutoResize;
        protected System.Windows.Forms.ToolTip _ToolTip;
        private IContainer components;

        #region Controls Constructor, Destructor and InitializeComponent

        public ActionControlBase()
            : base()
        {
            //This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        [System.ComponentModel.Browsable(true)]
        public bool ShowExecuteButton
        {
            get
            {
                return _ShowExecuteButton;
            }
            set
            {
                _ShowExecuteButton = value;

                // At runtime visibility is applied only by the Load handler, so changing it after
                // Load leaves the button as it was.
                if (DesignMode)
                {
                    _ButtonExecute.Visible = _ShowExecuteButton;
                }

                // Each assignment shifts Height by the button's height without comparing it to the
                // old value. With Height 100 and a button 23 high, setting true gives 123, and
                // setting true again gives 146. EnableAutoResize must already be true for any
                // change.
                if (!DesignMode && _EnableAutoResize)
                {
                    if (value)
                    {
                        Height += _ButtonExecute.Height;
                    }
                    else
                    {
                        Height -= _ButtonExecute.Height;
                    }
                }
            }
        }

        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.Localizable(true)]
        public string TextGroupBox
        {
            get
            {
                return _GroupBoxCommandText;
            }
            set
            {
                _GroupBoxCommandText = value;

                if (DesignMode)
                {
                    _GroupBoxCommand.Text = _GroupBoxCommandText;
                }
            }

        }

        [System.ComponentModel.Browsable(false)]
        public Button ButtonExecute
        {

            get
            {

                return _ButtonExecute;
            }

            set
            {
                _ButtonExecute = value;
            }

        }

        public bool EnableAutoResize
        {
            get
            {
                return _EnableAutoResize;
            }
            set
            {
                _EnableAutoResize = value;
            }
        }


        /// <summary>
        /// Initialize control data
        /// </summary>
        public virtual void InitializeControl()
        {

        }

        /// <summary>
        /// Validate the values the user selected
        /// </summary>
        /// <returns>
        /// True if values are valid, false otherwise
        /// </returns>
        public virtual bool ValidateValues()
        {

            // The default accepts every input.
            return true;
        }

        private void ActionControlBase_Load(object sender, EventArgs e)
        {

            _ButtonExecute.Visible = _ShowExecuteButton;
            _GroupBoxCommand.Text = _GroupBoxCommandText;
        }

        private void _GroupBoxCommand_Leave(object sender, System.EventArgs e)
        {
            // The returned bool is discarded here, so any warning to the user must come from the
            // override.
            ValidateValues();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components owns the tooltip created in InitializeComponent, so this releases it.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The tooltip stays up for 10 seconds and appears or reappears after 50 ms.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionControlBase));
            this._GroupBoxCommand = new System.Windows.Forms.GroupBox();
            this._ButtonExecute = new System.Windows.Forms.Button();
            this._ToolTip = new System.Windows.Forms.ToolTip(this.components);
            this._GroupBoxCommand.SuspendLayout();
            this.SuspendLayout();
            // 
            // _GroupBoxCommand
            // 
            this._GroupBoxCommand.Controls.Add(this._ButtonExecute);
            resources.ApplyResources(this._GroupBoxCommand, "_GroupBoxCommand");
            this._GroupBoxCommand.Name = "_GroupBoxCommand";
            this._GroupBoxCommand.TabStop = false;
            this._GroupBoxCommand.Leave += new System.EventHandler(this._GroupBoxCommand_Leave);
            // 
            // _ButtonExecute
            // 
            resources.ApplyResources(this._ButtonExecute, "_ButtonExecute");
            this._ButtonExecute.Name = "_ButtonExecute";
            this._ButtonExecute.UseVisualStyleBackColor = true;
            // 
            // _ToolTip
            // 
            this._ToolTip.AutoPopDelay = 10000;
            this._ToolTip.InitialDelay = 50;
            this._ToolTip.ReshowDelay = 50;
            // 
            // ActionControlBase
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._GroupBoxCommand);
            this.Name = "ActionControlBase";
            this.Load += new System.EventHandler(this.ActionControlBase_Load);
            this._GroupBoxCommand.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

    }
}
