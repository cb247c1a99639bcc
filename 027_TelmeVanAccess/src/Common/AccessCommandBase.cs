/*
 * Provides a base Windows Forms dialog that runs one asynchronous command at a time and locks its
 * close and execute buttons while the command runs. A subclass calls PrepareCommandExecution to
 * lock the UI and set _ResultHandler to HandleCommandResult. It then calls
 * FinalizeCommandExecution, which unlocks the UI and reports failure only when given false. When
 * the call completes, HandleCommandResult ends it, unlocks the UI and lets DetermineCommandSuccess
 * report the outcome. Errors are logged and passed to HandleCommandExecutionError, which cancels
 * and closes the dialog, and the FormClosing handler blocks closing while _CommandInProgress is
 * true.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;

namespace TelmeVan.Access.Common
{
    public class AccessCommandBase : Form
    {
        #region data

        /// <summary>
        /// Written only by InCommand and read by the FormClosing handler to refuse closing while a
        /// command runs.
        /// </summary>
        protected Boolean _CommandInProgress;
        protected IAsi _Asi;
        /// <summary>
        /// Set by PrepareCommandExecution; the IAsyncResult it receives must carry a
        /// MercuryCmdManagerAsyncState as AsyncState, or HandleCommandResult's cast throws.
        /// </summary>
        protected AsyncCallback _ResultHandler;

        #endregion

        #region construction

        public AccessCommandBase()
        {
            InitializeComponent();
        }

        public AccessCommandBase(IAsi asi)
        {
            InitializeComponent();
            _Asi = asi;
        }

        #endregion

        #region methods

        /// <summary>
        /// Call before starting a command; clearing and then setting the handler leaves exactly one
        /// delegate.
        /// </summary>
        protected virtual void PrepareCommandExecution()
        {
            InCommand(true);
            _ResultHandler = null;
            _ResultHandler = HandleCommandResult;
        }

        /// <summary>
        /// On true nothing changes, and the UI stays locked until HandleCommandResult runs.
        /// </summary>
        protected virtual void FinalizeCommandExecution(bool retval)
        {
            if (!retval)
            {
                ReportCommandResult(Constant.CmdFailed, Constant.CmdResult);
                InCommand(false);
            }
        }

        /// <summary>
        /// May be called from the completion thread, so it re-invokes itself on the thread that
        /// owns _ButtonClose before touching controls.
        /// </summary>
        public virtual void InCommand(Boolean commandInProgress)
        {
            if (_ButtonClose.InvokeRequired)
            {
                VoidBoolSignatureHandler d = InCommand;
                _ButtonClose.Invoke(d, new object[] { commandInProgress });
            }
            else
            {

                try
                {
                    _CommandInProgress = commandInProgress;
                    if (_CommandInProgress)
                    {
                        Cursor.Current = Cursors.WaitCursor;
                        _ButtonClose.Enabled = false;
                        foreach (var button in _ExecuteButtons)
                        {
                            button.Enabled = false;
                        }
                    }
                    else
                    {
                        Cursor.Current = Cursors.Default;
                        _ButtonClose.Enabled = true;
                        foreach (var button in _ExecuteButtons)
                        {
                            button.Enabled = true;
                        }
                    }
                }
                catch (Exception ex)
                {

                    AppContext.One.ExHandler.Handle(ex);
                    HandleCommandExecutionError();
                }

            }
        }

        /// <summary>
        /// Invoke is synchronous, so a caller on another thread waits until the message box is
        /// dismissed; message is the text and result the caption.
        /// </summary>
        protected void ReportCommandResult(string message, string result)
        {
            if (this.InvokeRequired)
            {
                VoidStringStringSigntureHandler d = ReportCommandResult;
                this.Invoke(d, new object[] { message, result });
            }
            else
            {
                MessageBox.Show(this, message, result);
            }

        }

        /// <summary>
        /// Unlocks before reporting, so the buttons are enabled and the form can close while the
        /// result message is shown. EndInvoke rethrows an exception from the command, which lands
        /// in the catch and closes the dialog.
        /// </summary>
        protected void HandleCommandResult(System.IAsyncResult cmdResult)
        {
            try
            {

                MercuryCmdManagerAsyncState state = (MercuryCmdManagerAsyncState)cmdResult.AsyncState;
                MercuryCmdManager manager = state.EndInvoke(cmdResult);
                InCommand(false);
                DetermineCommandSuccess(manager, state);

            }
            catch (Exception ex)
            {

                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        /// <summary>
        /// Example: a failed command whose state.Error has the message "Timeout" reports
        /// Constant.CmdFailed followed by a newline and "Timeout".
        /// </summary>
        protected virtual void DetermineCommandSuccess(MercuryCmdManager manager, MercuryCmdManagerAsyncState state)
        {
            string message = String.Empty;
            // Handle and Report Results
            if (manager.Success)
            {
                message = Constant.CmdSuccess;
            }
            else
            {
                message = Constant.CmdFailed;
                if (state.Error != null)
                {
                    message += "\n" + state.Error.Message;
                }
            }

            ReportCommandResult(message, Constant.CmdResult);
        }

        /// <summary>
        /// Re-invokes itself on the UI thread and returns, so the steps below run only there.
        /// InCommand(false) must come first, or the FormClosing handler would cancel the Close
        /// call.
        /// </summary>
        protected void HandleCommandExecutionError()
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new MethodInvoker(HandleCommandExecutionError));
                return;
            }
            InCommand(false);
            MessageBox.Show(Constant.CmdError, Constant.CmdResult, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Covers every way of closing, including the window's close box and _ButtonClose, whose
        /// DialogResult is OK.
        /// </summary>
        private void AccessCommandBase_FormClosing(object sender, FormClosingEventArgs e)
        {
            e.Cancel = _CommandInProgress;
        }

        #endregion

        #region events

        private void _ButtonClose_Click(object sender, EventArgs e)
        {
            HandleCloseButtonClick(sender, e);
        }

        /// <summary>
        /// Empty hook for subclasses; the click still closes the form through the button's
        /// DialogResult unless a command is running.
        /// </summary>
        protected virtual void HandleCloseButtonClick(object sender, EventArgs e)
        {
        }

        #endregion

        #region generated

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AccessCommandBase));
            this._ButtonClose = new System.Windows.Forms.Button();
            this._ToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            this._ButtonClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this._ButtonClose, "_ButtonClose");
            this._ButtonClose.Name = "_ButtonClose";
            this._ButtonClose.UseVisualStyleBackColor = true;
            this._ButtonClose.Click += new System.EventHandler(this._ButtonClose_Click);
            this._ToolTip.AutoPopDelay = 10000;
            this._ToolTip.InitialDelay = 50;
            this._ToolTip.ReshowDelay = 50;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._ButtonClose);
            this.Name = "AccessCommandBase";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.AccessCommandBase_FormClosing);
            this.ResumeLayout(false);

        }

        private IContainer components;
        protected Button _ButtonClose;
        protected ToolTip _ToolTip;

        #endregion


        /// <summary>
        /// Subclasses add their command buttons here so InCommand enables and disables them
        /// together with the close button.
        /// </summary>
        protected List<Button> _ExecuteButtons = new List<Button>();
        
        

    }
}
