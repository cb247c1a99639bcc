using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading.Tasks;

namespace TelmeVan.AccessUI.OtherDialogs
{
    /// <summary>
    /// This class is used to display a popup window for tasks
    /// with a progress bar.
    /// </summary>
    public class ProgressPopup : System.Windows.Forms.Form
    {
        /// <summary>
        /// _tasks is the list of tasks to be performed.
        /// Each task is a tuple containing the task and its user displayable text string.
        /// </summary>
        private readonly System.Collections.Generic.List<System.Tuple<System.Func<bool>, string>> _tasks;

        /// <summary>
        /// _abortTask is the function to be called when aborting the tasks.
        /// </summary>
        private readonly System.Func<bool> _abortTask;

        /// <summary>
        /// _shouldAbort is true if we are aborting.
        /// </summary>
        private bool _shouldAbort;

        /// <summary>
        /// Constructor for ProgressPopup
        /// </summary>
        /// <param name="tasks">
        /// "tasks" is the list of tasks to be performed.
        /// Each task is a tuple containing the task and its user displayable text string.
        /// The tasks are done in the same order they appear in "tasks"
        /// </param>
        /// <param name="abortable">
        /// "abortable" is true is the tasks can be aborted, false otherwise
        /// </param>
        /// <param name="abortTask">
        /// "abortTask" is the function to be called when aborting the tasks
        /// </param>
        public ProgressPopup(System.Collections.Generic.List<System.Tuple<System.Func<bool>, string>> tasks, bool abortable, System.Func<bool> abortTask = null)
        {
            InitializeComponent();
            this._shouldAbort = false;
            this._tasks = tasks;
            // When no abortTask is given, _abortTask stays null and the abort path in OnLoad skips
            // the cleanup step.
            if (abortTask != null)
                this._abortTask = abortTask;

            // Integer division over the bar's range, which the designer leaves at its default (0
            // to 100). For example, 3 tasks give a step of 33, so the bar reaches 99 after the
            // last task; more than 100 tasks give a step of 0. The list must hold at least one
            // entry, because an empty list throws DivideByZeroException here.
            this._progressBar.Step = (this._progressBar.Maximum - this._progressBar.Minimum) / this._tasks.Count;
            // With abortable false the button is hidden and disabled, so only a task returning
            // false can set _shouldAbort.
            this._buttonAbort.Visible = abortable;
            this._buttonAbort.Enabled = abortable;
        }

        /// <summary>
        /// This function is called when the form is loaded
        /// </summary>
        private async void OnLoad(object sender, EventArgs e)
        {
            // "this.DialogResult" is set to OK unless _shouldAbort is true
            foreach (var task in this._tasks)
            {
                // exit the loop if user is trying to abort
                if (this._shouldAbort)
                    break;

                // display the task's description
                this._labelDescription.Text = task.Item2;

                // perform the task in a new thread
                var retVal = await System.Threading.Tasks.Task<bool>.Factory.StartNew(task.Item1);

                // task done, update progress bar unless aborting
                if (!this._shouldAbort)
                {
                    // The step is skipped once an abort is requested. A task that returns false
                    // still advances the bar before its failure message is shown.
                    this._progressBar.PerformStep();
                    if (!retVal)
                    {
                        // After the await, execution resumes on the UI thread, so the message box
                        // and the _shouldAbort flag are only touched there. A failure stops the
                        // remaining tasks and runs the same cleanup as an Abort click.
                        MessageBox.Show(string.Format(ResUI.PopupFailed, task.Item2));
                        this._shouldAbort = true;
                    }
                }
            }

            // This is set both by a user abort and by a failed task, and both return
            // DialogResult.Abort.
            bool abortClicked = false;

            // if task list is aborted, execute the abort clean
            if (this._shouldAbort)
            {
                // if no cleanup function, then quit; if not, execute cleanup function in new thread
                if (this._abortTask != null)
                    await System.Threading.Tasks.Task<bool>.Factory.StartNew(this._abortTask);
                
                abortClicked = true;
            }

            // close the form with the correct return value
            this.DialogResult = abortClicked ? System.Windows.Forms.DialogResult.Abort : System.Windows.Forms.DialogResult.OK;
        }

        /// <summary>
        /// Process Abort button click.
        /// </summary>
        private void OnAbortClicked(object sender, EventArgs e)
        {
            // Repeated clicks are ignored. The flag is only checked between tasks, so the running
            // task finishes first and its result is then discarded.
            if (!this._shouldAbort)
            {
                // show this is happening by updating button and text
                this._progressBar.Style = ProgressBarStyle.Marquee;
                // Marquee mode is used because the time left for the running task and the cleanup
                // is unknown.
                this._progressBar.MarqueeAnimationSpeed = 20;
                this._labelDescription.Text = ResUI.Aborting;

                // set abort flag and let the task managing thread do the rest of the processing
                this._shouldAbort = true;
            }
        }

        #region Dispose and InitializeComponent

        /// <summary>
        /// Required field for designer.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">
        /// True if managed resources should be disposed; otherwise, false.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this._progressBar = new System.Windows.Forms.ProgressBar();
            this._buttonAbort = new System.Windows.Forms.Button();
            this._labelDescription = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // _progressBar
            // 
            this._progressBar.Location = new System.Drawing.Point(12, 12);
            this._progressBar.Name = "_progressBar";
            this._progressBar.Size = new System.Drawing.Size(360, 30);
            this._progressBar.TabIndex = 0;
            // 
            // _buttonAbort
            // 
            this._buttonAbort.Location = new System.Drawing.Point(12, 48);
            this._buttonAbort.Name = "_buttonAbort";
            this._buttonAbort.Size = new System.Drawing.Size(75, 23);
            this._buttonAbort.TabIndex = 1;
            this._buttonAbort.Text = "Abort";
            this._buttonAbort.UseVisualStyleBackColor = true;
            this._buttonAbort.Click += new System.EventHandler(this.OnAbortClicked);
            // 
            // _labelDescription
            // 
            this._labelDescription.Location = new System.Drawing.Point(93, 50);
            this._labelDescription.Name = "_labelDescription";
            this._labelDescription.Size = new System.Drawing.Size(279, 18);
            this._labelDescription.TabIndex = 2;
            this._labelDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ProgressPopup
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(384, 81);
            this.ControlBox = false;
            this.Controls.Add(this._labelDescription);
            this.Controls.Add(this._buttonAbort);
            this.Controls.Add(this._progressBar);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximumSize = new System.Drawing.Size(400, 120);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(400, 120);
            this.Name = "ProgressPopup";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = " ";
            this.Load += new System.EventHandler(this.OnLoad);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.ProgressBar _progressBar;
        private System.Windows.Forms.Button _buttonAbort;
        private System.Windows.Forms.Label _labelDescription;
    }
}
