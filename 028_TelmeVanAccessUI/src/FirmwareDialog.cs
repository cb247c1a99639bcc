/*
 * Sends a firmware file to a panel (SCP) or to a module on a panel (SIO), offers a panel reset and
 * a remote service-logging toggle, and watches an event service to learn when a download ends. The
 * constructor finds the host computer name from the link tree and connects an AccessEventClient.
 * The download button validates the path, brings the panel online, subscribes to SIO transactions
 * or SCP status reports, and then issues the command through _Asi. Completion events are
 * marshalled to the UI thread, where they clear _DownloadInProgress, re-enable the controls and
 * drop the subscription. While _DownloadInProgress is set, closing asks for confirmation and
 * losing services closes the form.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.IO;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    public partial class FirmwareDialog : AccessCommandBase
    {
        /// <summary>
        /// Advisory value in an SCP ID report that is treated as a finished download, and only
        /// after _DownloadStarted has been set.
        /// </summary>
        private short FIRMWARE_COMPLETE_SCP;
        /// <summary>
        /// The SIO or SCP being updated; its runtime type chooses the command, subscription and
        /// cleanup path throughout the dialog.
        /// </summary>
        private AccessBO _AccessObject;
        /// <summary>
        /// True from a successful firmware command until completion is reported or services drop;
        /// while true, closing the form asks for confirmation and a service loss closes it.
        /// </summary>
        private bool _DownloadInProgress;
        /// <summary>
        /// Used on the SCP path only: set once a status report shows the loading advisory, so a
        /// completion advisory seen before loading began is ignored.
        /// </summary>
        private bool _DownloadStarted;
        /// <summary>
        /// Event connection owned by this dialog; it is subscribed to SIO transactions or SCP
        /// status reports only around a download.
        /// </summary>
        private AccessEventClient _FirmwareEventClient;
        
        [Localizable(false)]
        public FirmwareDialog(IAsi asi, AccessBO accessObject, ImageList imageList)
            : base(asi)
        {
            InitializeComponent();
            _MasterImageList = imageList;
            _AccessObject = accessObject;
            // The reset is only offered for panels. ExecuteResetPanelCommand casts to SCP, so the
            // button has to stay hidden for modules.
            if (_AccessObject is SIO)
            {
                _ButtonResetPanel.Visible = false;
            }
            else if (_AccessObject is SCP)
            {
                _ButtonResetPanel.Visible = true;
            }

            //Get Host name
            LinkNode hostNode = LinkNodeManager.GetSCP(_AccessObject.Link).Link.Parent.Parent;
            // The host node sits two levels above the SCP link. Its access object is created on
            // demand so the Channel cast below has something to read.
            if (hostNode.AccessObjectLink == null)
            {
                hostNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(hostNode);
            }
            // The computer name seeds the file box with a UNC root (host PC01 gives \\PC01\) and
            // is passed to the firmware and logging commands.
            _ComputerName = ((Channel)(hostNode.AccessObjectLink)).ComputerName;
            _LabelComputerName.Text = _ComputerName;
            _TextBoxFileName.Text = @"\\" + _ComputerName + @"\";

            #region custom
            _ExecuteButtons.Add(_ButtonBrowse);
            _ExecuteButtons.Add(_ButtonDownloadFirmware);
            _ExecuteButtons.Add(_ButtonResetPanel);
            _ExecuteButtons.Add(_buttonToggleLogging);
            #endregion
            // Connects only when the client says a connect is required; the
            // ServicesBecameAvailable handler repeats this check so a later reconnection is picked
            // up.
            _FirmwareEventClient = new AccessEventClient();

            if (_FirmwareEventClient.IsConnectRequired)
            {
                _FirmwareEventClient.Connect(false);
            }
            _FirmwareEventClient.ServicesBecameAvailable += new EventHandler(_FirmwareEventClient_ServicesBecameAvailable);
            _FirmwareEventClient.ServicesBecameUnavailable += new EventHandler(_FirmwareEventClient_ServicesBecameUnavailable);

            //Set HelpFile
            _helpProvider.HelpNamespace = System.Windows.Forms.Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\EvroTec.chm";
        }

        #region Button Click Handlers

        [Localizable(false)]
        private void _ButtonBrowse_Click(object sender, EventArgs e)
        {
            try
            {
                // The browser starts at the host's UNC root, matching the prefix placed in the
                // text box. The chosen file is validated at once so the error icon updates.
                using (OpenFileDialog dlg = new OpenFileDialog())
                {
                    dlg.RestoreDirectory = true;
                    dlg.InitialDirectory = @"\\" + _ComputerName;
                    dlg.Title = Constant.OpenFileDialogFirmware;

                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        _TextBoxFileName.Text = dlg.FileName;
                        ValidateFileName();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure while browsing is logged, and then the whole dialog is cancelled and
                // closed.
                AppContext.One.ExHandler.Handle(ex);
                HandleFirmwareDialogError();
            }
        }

        /// <summary>
        /// Validates and asks for confirmation, then disables the download group and the Close
        /// button and runs the command. On a false result or an exception the controls are
        /// restored. On success they stay disabled until a completion event re-enables them.
        /// </summary>
        private void _ButtonDownloadFirmware_Click(object sender, EventArgs e)
        {
            try
            {
                bool isValid = true;
                try
                {
                    isValid = ValidateFileName();
                    // Even a valid file is refused while the event service is down, because
                    // completion is only ever detected through its events.
                    if (isValid && !_FirmwareEventClient.IsAvailable)
                    {
                        isValid = false;
                        MessageBox.Show(TelmeVan.Access.Common.ResUI.Services_are_unavailable___Please_establish_services_and_retry_,
                            TelmeVan.Access.Common.ResUI.Firmware_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }                    
                }
                catch (Exception ex)
                {
                    AppContext.One.ExHandler.Handle(ex);
                    HandleValidationDialogError();
                }

                // Nothing is sent unless the user answers Yes; answering No leaves the form as it
                // was.
                if (isValid && (MessageBox.Show(Constant.FirmwareAreYouSure, Constant.HeaderFirmware, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes))
                {
                    Cursor = Cursors.WaitCursor;
                    _GroupBoxFirmwareDownload.Enabled = false;
                    _ButtonClose.Enabled = false;
                    bool success = ExecuteFirmwareCommand();
                    if (!success)
                    {
                        Cursor = Cursors.Default;
                        _GroupBoxFirmwareDownload.Enabled = true;
                        _ButtonClose.Enabled = true;
                        MessageBox.Show(Constant.FirmwareDownloadFailure, Constant.HeaderFirmware,
                         MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                
            }
            catch (Exception ex)
            {
                Cursor = Cursors.Default;
                _GroupBoxFirmwareDownload.Enabled = true;
                _ButtonClose.Enabled = true;
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        /// <summary>
        /// Wraps the reset in the inherited PrepareCommandExecution and FinalizeCommandExecution
        /// pair, unlike the download, which manages its own controls.
        /// </summary>
        private void _ButtonResetPanel_Click(object sender, EventArgs e)
        {
            try
            {
                PrepareCommandExecution();
                bool success = ExecuteResetPanelCommand();
                FinalizeCommandExecution(success);

            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }
        #endregion

        #region Transaction Event Handler

        private void _FirmwareEventClient_TransactionEventReceived(object sender, AccessTransactionEventArgs args)
        {
            try
            {
                // Called on an event-client thread, so the handler re-invokes itself on the UI
                // thread through the text box. Any transaction code other than
                // FIRMWARE_COMPLETE_SIO is ignored.
                if (_TextBoxFileName.InvokeRequired)
                {
                    AccessTransactionEventHandler del = new AccessTransactionEventHandler(_FirmwareEventClient_TransactionEventReceived);
                    _TextBoxFileName.Invoke(del, (new object[] { sender, args }));
                }
                else
                {
                    // The event payload is decompressed before its transaction code can be read.
                    short transactionCode = args.Event.DecompressTransactionEvent().Transaction.TransCode;

                    if (transactionCode == FIRMWARE_COMPLETE_SIO)
                    {
                        _DownloadInProgress = false;
                        Cursor = Cursors.Default;
                        _GroupBoxFirmwareDownload.Enabled = true;
                        _ButtonClose.Enabled = true;
                        // Unsubscribing before the modal box is shown means later transactions no
                        // longer reach this handler.
                        UnregisterForSioTransactions();                        
                        MessageBox.Show(Constant.FirmwareDownloadComplete, Constant.HeaderFirmware,
                            MessageBoxButtons.OK, MessageBoxIcon.Information);
                        
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleFirmwareDialogError();
            }
        }

       private void _FirmwareEventClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
        {
            try
            {
                // Uses the same UI-thread marshalling as the transaction handler. The advisory
                // works as a two-step latch: a report with advisory 2 (FIRMWARE_LOADING) sets
                // _DownloadStarted, and a later FIRMWARE_COMPLETE_SCP report finishes the
                // download. A completion value that arrives first is ignored.
                if (_TextBoxFileName.InvokeRequired)
                {
                    AccessHardwareStatusEventHandler rdel = new AccessHardwareStatusEventHandler(_FirmwareEventClient_HardwareStatusEventReceived);
                    _TextBoxFileName.Invoke(rdel, (new object[] { sender, args, statusEvent }));
                }
                else
                {
                    if (statusEvent.ReplyType == MercurySCPReplyType.statusIdReport)
                    {
                        // The cast relies on statusIdReport replies carrying an SCPReplyIDReport.
                        SCPReplyIDReport sr = (SCPReplyIDReport)statusEvent.Reply.ReplyData;
                        if (sr.FirmwareAdvisory == FIRMWARE_COMPLETE_SCP && _DownloadStarted)
                        {
                            _DownloadInProgress = false;
                            _DownloadStarted = false;
                            Cursor = Cursors.Default;
                            _GroupBoxFirmwareDownload.Enabled = true;
                            _ButtonClose.Enabled = true;
                            UnregisterForScpStatus();

                            MessageBox.Show(Constant.FirmwareDownloadComplete, Constant.HeaderFirmware,
                              MessageBoxButtons.OK, MessageBoxIcon.Information);

                        }
                        else if (_DownloadStarted == false && sr.FirmwareAdvisory == FIRMWARE_LOADING)
                        {
                            _DownloadStarted = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleFirmwareDialogError();
            }
        }
        

        #endregion

        #region UI Event Handlers

        /// <summary>
        /// Only reconnects and touches no controls, so it needs no UI-thread marshalling.
        /// </summary>
        private void _FirmwareEventClient_ServicesBecameAvailable(object sender, EventArgs e)
        {
            if (_FirmwareEventClient.IsConnectRequired)
            {
               _FirmwareEventClient.Connect(false);
            }
        }

        private void _FirmwareEventClient_ServicesBecameUnavailable(object sender, EventArgs e)
        {
            if (_TextBoxFileName.InvokeRequired)
            {
                EventHandler del = new EventHandler(_FirmwareEventClient_ServicesBecameUnavailable);
                _TextBoxFileName.Invoke(del, (new object[] { sender, e }));
            }
            else
            {
                // Outside a download, a service loss is ignored. During one, the flag is cleared
                // before Close so FormClosing does not ask for confirmation again.
                if (_DownloadInProgress)
                {
                    _DownloadInProgress = false;
                    MessageBox.Show(TelmeVan.Access.Common.ResUI.The_services_have_been_disconnected___Please_establish_connectivity_and_retry___Form_will_close_,
                            TelmeVan.Access.Common.ResUI.Firmware_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    DialogResult = DialogResult.Cancel;
                    Close();
                }
            }
        }

        /// <summary>
        /// Answering No cancels the close. Answering Yes closes even mid-download, and Dispose then
        /// removes the subscription.
        /// </summary>
        private void FirmwareDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (_DownloadInProgress)
            {
                if (MessageBox.Show(Constant.FirmwareDownloadInProgressClose,
                    Constant.HeaderFirmware, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                {
                    e.Cancel = true;
                }
            }
        }

        #endregion

        #region Private Method
       /// <summary>
       /// Returns the firmware command's result; for an object that is neither SIO nor SCP nothing
       /// is sent and false is returned. Each path subscribes before sending the command, so an
       /// early completion event has a handler waiting.
       /// </summary>
       private bool ExecuteFirmwareCommand()
        {
            bool success = false;

            string firmwareFileName = _TextBoxFileName.Text.Trim();

            if (_AccessObject is SIO)
            {
                SIO sio = (SIO)_AccessObject;
                // Convert.ToInt16 throws for IDs outside the short range, and the caller's catch
                // then restores the controls.
                short panelID = Convert.ToInt16(sio.SCP_ID);
                // An offline panel is re-initialized before sending; the restarted flag it returns
                // is not used.
                VerifyScpAvailable(panelID);
                RegisterForSioTransactions();

                // Writes TRANS_LOG_ENABLE as the panel's transaction log index before the SIO
                // download; the return value is not checked.
                _Asi.ScpSetTransactionLogIndexCommand(panelID, TRANS_LOG_ENABLE, null);
                success = _Asi.SioFirmwareCommand(panelID, Convert.ToInt16(sio.MercuryIndex), firmwareFileName, _ComputerName);
            }
            else if (_AccessObject is SCP)
            {
                SCP scp = (SCP)_AccessObject;
                VerifyScpAvailable(Convert.ToInt16(scp.SCP_ID));
                // Cleared so that an advisory left over from an earlier download cannot satisfy
                // the completion check.
                _DownloadStarted = false;
                RegisterForScpStatus();
                success = _Asi.ScpFirmwareCommand(Convert.ToInt16(scp.SCP_ID), firmwareFileName, _ComputerName);
            }
            // Only a true result sets _DownloadInProgress, which gates the close prompt and the
            // service-loss handling.
            if (success)
            {
                _DownloadInProgress = true;
            }
            return success;
        }

        private bool ExecuteResetPanelCommand()
        {
            // The cast assumes an SCP, which holds because the reset button is hidden for SIO
            // objects. The inherited _ResultHandler is passed along with the command.
            SCP scp = (SCP)_AccessObject;
            bool success = _Asi.ScpResetPanelCommand(Convert.ToInt16(scp.SCP_ID),_ResultHandler);

            return success;
        }

        private void RegisterForScpStatus()
        {
            // When the client is unavailable, nothing is subscribed and only a log line is
            // written, so completion will not be reported to this dialog.
            if (_FirmwareEventClient.IsAvailable)
            {
                short panelID = -1;
                SCP scp = (SCP)_AccessObject;
                panelID = Convert.ToInt16(scp.SCP_ID);

                AccessHardwareStatusFilterSpec spec = new AccessHardwareStatusFilterSpec();
                spec.AddReplyType(MercurySCPReplyType.statusIdReport);
                spec.AddPanelID(panelID);
                // Removing the handler before adding it keeps exactly one attached if a second
                // download is started.
                _FirmwareEventClient.HardwareStatusEventReceived -= new AccessHardwareStatusEventHandler(_FirmwareEventClient_HardwareStatusEventReceived);
                _FirmwareEventClient.HardwareStatusEventReceived += new AccessHardwareStatusEventHandler(_FirmwareEventClient_HardwareStatusEventReceived);
                _FirmwareEventClient.SubscribeToHardwareStatusEvents(spec);
            }
            else
            {
                AppContext.One.Logger.Log("Event Client Not Available.  Cannot register for SCP Status Reports.");
            }
        }

        private void RegisterForSioTransactions()
        {
            if (_FirmwareEventClient.IsAvailable)
            {
                SIO sio = (SIO)_AccessObject;

                AccessTransactionSubscriptionFilterSpec spec = new AccessTransactionSubscriptionFilterSpec();
                // Filters on this SIO's namespace and source ID plus its panel, so transactions
                // from other modules do not reach the handler.
                spec.AddNamespaceIDSourceDBIDPair(Convert.ToInt16(sio.NameSpaceID),
                   Convert.ToInt16(sio.SIO_ID));
                spec.AddPanelID(Convert.ToInt16(sio.SCP_ID));

                _FirmwareEventClient.TransactionEventReceived -= new AccessTransactionEventHandler(_FirmwareEventClient_TransactionEventReceived);
                _FirmwareEventClient.TransactionEventReceived += new AccessTransactionEventHandler(_FirmwareEventClient_TransactionEventReceived);
                _FirmwareEventClient.SubscribeToTransactionEvents(spec);
            }
            else
            {
                AppContext.One.Logger.Log("Event Client Not Available.  Cannot register for SIO Transactions.");
            }
        }
        
        private void UnregisterForScpStatus()
        {
            // Skipped while the client is unavailable, in which case the handler stays attached.
            if (_FirmwareEventClient.IsAvailable)
            {
                _FirmwareEventClient.HardwareStatusEventReceived -= new AccessHardwareStatusEventHandler(_FirmwareEventClient_HardwareStatusEventReceived);
                _FirmwareEventClient.UnsubscribeToHardwareStatusEvents();
            }
        }

        private void UnregisterForSioTransactions()
        {
            if (_FirmwareEventClient.IsAvailable)
            {
                _FirmwareEventClient.TransactionEventReceived -= new AccessTransactionEventHandler(_FirmwareEventClient_TransactionEventReceived);
                _FirmwareEventClient.UnsubscribeToTransactionEvents();
            }
        }

        /// <summary>
        /// Shared fallback for UI failures: it reports the error, then cancels and closes the
        /// dialog.
        /// </summary>
        protected void HandleFirmwareDialogError()
        {
            MessageBox.Show(Constant.ExceptionFailUIProcessing, Constant.HeaderProcessingError, MessageBoxButtons.OK, MessageBoxIcon.Error);
            DialogResult = DialogResult.Cancel;
            Close();
        }

        protected void HandleValidationDialogError()
        {
            MessageBox.Show(Constant.ExceptionFailValidation, Constant.HeaderValidationError, MessageBoxButtons.OK, MessageBoxIcon.Error);
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Returns true only when the trimmed path is non-empty and File.Exists finds it. The error
        /// provider shows the reason otherwise and is cleared on success. File.Exists returns false
        /// rather than throwing for a bad path or one without access, so such a path counts as
        /// missing.
        /// </summary>
        private bool ValidateFileName()
        {
            bool isValid = false;
            try
            {
                string firmwareFileName = _TextBoxFileName.Text.Trim();

                if (firmwareFileName.Length == 0)
                {
                    _errorProvider.SetError(_TextBoxFileName, ResUI.FirmwareFileNotSpecified);
                }
                else
                {
                    if (System.IO.File.Exists(firmwareFileName))
                    {
                        _errorProvider.SetError(_TextBoxFileName, String.Empty);
                        isValid = true;
                    }
                    else
                    {
                        _errorProvider.SetError(_TextBoxFileName, ResUI.FirmwareFileDoesNotExist);
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
            return isValid;
        }

        private void VerifyScpAvailable(short scpId)
        {
            // Initializes the panel only when it is reported offline; an online panel is left
            // alone.
            if (!_Asi.IsPanelOnline(scpId))
            {
                bool restarted = false;
                _Asi.InitializePanel(scpId, true, out restarted);
            }
        }

        #endregion

        private void FirmwareDialog_Load(object sender, EventArgs e)
        {
            try
            {
             // ImageList is assigned before ImageIndex because the index refers into that list.
             // Any failure here closes the dialog with a load error.
             _LabelImage.ImageList = _MasterImageList;
            _LabelImage.ImageIndex = _AccessObject.DefaultIcon;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(Constant.ExceptionFailFirmwareDialogLoad, Constant.HeaderLoadError,
                MessageBoxButtons.OK, MessageBoxIcon.Error);
                DialogResult = DialogResult.Cancel;
                Close();
            }
        }

        private void _buttonToggleLogging_Click(object sender, EventArgs e)
        {
            try
            {
                // The Enable radio button gives the requested setting, and the computer name comes
                // from the label the constructor filled. A false return and an exception both show
                // the same failure message, and the exception is not logged.
                bool toggleValue = _radioButtonEnableServiceLogging.Checked;
                string computerName = _LabelComputerName.Text.Trim();
                if (_Asi.ToggleDebugLogging(toggleValue, computerName))
                {
                    // Conditional required so resource will be localizable
                    string messageTail = toggleValue ? ResUI.MaintenanceServiceLoggingEnabled : ResUI.MaintenanceServiceLoggingDisabled;
                    string finalMessage = string.Format(ResUI.MaintenanceServiceLogging, messageTail);
                    MessageBox.Show(finalMessage, ResUI.MaintenanceServiceLoggingHeader, MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    MessageBox.Show(ResUI.MaintenanceServiceLoggingFailure, ResUI.MaintenanceServiceLoggingHeader, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch (Exception)
            {
                MessageBox.Show(ResUI.MaintenanceServiceLoggingFailure, ResUI.MaintenanceServiceLoggingHeader, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #region Variable Definitions

        /// <summary>
        /// Advisory value in SCP ID reports that sets _DownloadStarted.
        /// </summary>
        private short FIRMWARE_LOADING = 2;
        /// <summary>
        /// Transaction code that ends an SIO download in the transaction handler.
        /// </summary>
        private short FIRMWARE_COMPLETE_SIO = 5;
        /// <summary>
        /// Empty until the constructor reads it from the host channel.
        /// </summary>
        private string _ComputerName = string.Empty;
        /// <summary>
        /// Value written as the panel's transaction log index before an SIO download.
        /// </summary>
        private short TRANS_LOG_ENABLE = -2;

        #endregion
    }
}
