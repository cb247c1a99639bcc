/*
 * Runs a timed link session for one reader: on load it asks the controller, through the IAsi
 * interface, to put the reader into programming mode, then counts down five minutes with a
 * one-second timer and closes when time runs out or the user ends it. Every close goes through
 * FormClosing, which asks for run mode again. If the programming-mode command reports failure, the
 * user is offered a download and a Yes answer is kept in ShowDownloadDialog.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Properties;

namespace TelmeVan.AccessUI.OtherDialogs
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    public partial class GatewayLinkDialog : Form
    {
        private readonly short _scpId;
        private readonly short _mercuryIndex;
        private readonly IAsi _asi;
        /// <summary>
        /// Five minutes, 300 seconds; with the timer's 1000 ms interval this is one tick per
        /// second.
        /// </summary>
        private const int MaxTimeoutSeconds = 5 * 60;
        /// <summary>
        /// Counts timer ticks since Load started the timer and is compared against
        /// MaxTimeoutSeconds.
        /// </summary>
        private int _currentTimeoutSecondsElapsed;

        public GatewayLinkDialog(short scpId, short mercuryIndex, IAsi asi)
        {
            InitializeComponent();
            _scpId = scpId;
            _mercuryIndex = mercuryIndex;
            _asi = asi;
        }

        /// <summary>
        /// Set to true only when the user answers Yes in DisplayLinkError; nothing else in this
        /// class sets it.
        /// </summary>
        public bool ShowDownloadDialog { get; set; }

        /// <summary>
        /// Raised for every close path (End button, timeout, link error, failed load, window close
        /// box), so each one asks for run mode.
        /// </summary>
        private void GatewayLinkDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            EnableLinkMode(false);
        }

        private bool EnableLinkMode(bool enable)
        {
            // Nothing is sent and false is returned when no IAsi was given or either id is -1.
            if (_asi == null || _scpId == -1 || _mercuryIndex == -1)
                return false;

            // The return value only tells whether the command was issued; the completion callback
            // decides success later, and only when enabling, so the run-mode result on close is
            // never checked.
            return _asi.AcrModeSetCommand(_scpId, _mercuryIndex, enable
                                                                 ? (short) SystemMode.Programming
                                                                 : (short) SystemMode.Run, ar =>
                                                                                           {
                                                                                               if (enable)
                                                                                               {
                                                                                                   var state =
                                                                                                       (MercuryCmdManagerAsyncState) ar.AsyncState;
                                                                                                   // EndInvoke on the cast async state yields the
                                                                                                   // command manager whose Success flag decides whether
                                                                                                   // the error dialog appears.
                                                                                                   var cmdManager = state.EndInvoke(ar);
                                                                                                   // The error dialog is marshalled when called off the
                                                                                                   // UI thread and shown directly otherwise.
                                                                                                   if (!cmdManager.Success && InvokeRequired)
                                                                                                   {
                                                                                                       Invoke(new MethodInvoker(() => DisplayLinkError()));
                                                                                                   }
                                                                                                   else if (!cmdManager.Success)
                                                                                                   {
                                                                                                       DisplayLinkError();
                                                                                                   }
                                                                                               }
                                                                                           });
        }

        private void DisplayLinkError()
        {
            // Stopped first so a tick cannot close the form while the message box is open; the
            // Close below then triggers FormClosing and run mode.
            _timerCountdown.Stop();
            DialogResult result = MessageBox.Show(this,
                                                  Resources.ConfigHW_PerformLinkClick_Unable_to_initiate_link__You_must_first_download_the_door_to_the_controller__Do_you_want_to_download_now_,
                                                  Resources.ConfigHW_PerformLinkClick_Download_Required,
                                                  MessageBoxButtons.YesNo,
                                                  MessageBoxIcon.Exclamation);

            if (result == DialogResult.Yes)
                ShowDownloadDialog = true;

            Close();
        }

        private void _buttonEnd_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void _timerCountdown_Tick(object sender, EventArgs e)
        {
            _currentTimeoutSecondsElapsed++;

            // Example: tick 300 leaves 0 and shows 00:00; tick 301 makes elapsed 301, which
            // exceeds 300, so Close is called and the label call below is clamped to 00:00.
            if (_currentTimeoutSecondsElapsed > MaxTimeoutSeconds)
                Close();

            SetCountdownLabelSeconds(MaxTimeoutSeconds - _currentTimeoutSecondsElapsed);
        }

        private void SetCountdownLabelSeconds(int secondsRemanining)
        {
            // Negative values arise only on the tick that triggers Close; clamping keeps the label
            // from showing a negative time.
            if (secondsRemanining < 0)
                secondsRemanining = 0;

            // Example: 300 seconds formats as 05:00; the colon is escaped because TimeSpan custom
            // formats need literal characters quoted.
            _labelCountdown.Text = Resources.GatewayLinkDialog_SetCountdownLabelSeconds_Link_Time_Remaining__ +
                                   TimeSpan.FromSeconds(secondsRemanining).ToString("mm\\:ss");
        }

        private void GatewayLinkDialog_Load(object sender, EventArgs e)
        {
            // If the command could not even be issued, report it and close; Close still raises
            // FormClosing, which tries run mode and hits the same guard.
            if (!EnableLinkMode(true))
            {
                MessageBox.Show(Resources.GatewayLinkDialog_GatewayLinkDialog_Load_,
                                Resources.Link_Failed,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation);

                Close();
                return;
            }

            // Shows the full 05:00 before the first tick, which arrives one second after Start.
            SetCountdownLabelSeconds(MaxTimeoutSeconds);
            _timerCountdown.Start();
        }
    }
}
