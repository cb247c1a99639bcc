/*
 * Tracks a batch of commands from queuing, through posting to the service client, to each
 * command's reported outcome, and signals when every queued command has a result. Add puts a
 * command into both the pending set and the outbound list. SendCommands posts and clears the
 * outbound list, while CmdProcessing moves each reported command from pending into the success or
 * failure collection. When pending becomes empty, FinishProcessing sets the wait handle used by
 * synchronous sends and raises FinishedProcessing. The async variants run the synchronous path
 * through a delegate's BeginInvoke, and two locks keep queuing/sending apart from completion
 * bookkeeping.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Collections.Generic;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Access.Common.Properties;
using TelmeVan.Extensions;
using TelmeVan;
using TelmeVan.Access.Common.ReplyClasses;
using ExceptionExtensions = TelmeVan.Extensions.ExceptionExtensions;

namespace TelmeVan.Access.Common
{

    /// <summary>
    /// This class manages a collection of commands to send to the MercuryCollection.  The SendCommands method is called 
    /// to send the new commands.  This method is asynchronous.  New members are added either prior or after being sent with 
    /// the Add method
    /// </summary>
    public class MercuryCmdManager
    {
        /// <summary>
        /// Client each command is posted through; the parameterless constructors pass the shared
        /// lazily created instance.
        /// </summary>
        [SuppressMessage("ReSharper", "InconsistentNaming", Justification = "WCF proxy client")]
        private readonly AccessSystemManagerClient _mAsmService;
        /// <summary>
        /// Exists only while SendCommandsGetResults is running and is null otherwise, so
        /// FinishProcessing signals it only when a synchronous caller is waiting.
        /// </summary>
        private AutoResetEvent _arFinishedEvent;
        /// <summary>
        /// Commands added but not yet reported through CmdProcessing; Success stays false while
        /// this holds anything.
        /// </summary>
        private readonly SynchronizedCollection<MercuryCmd> _pendingMercCmds;
        /// <summary>
        /// Outbound list, emptied after each SendCommands pass, so a command is posted once even
        /// though it stays pending until reported.
        /// </summary>
        private readonly SynchronizedCollection<MercuryCmd> _mercCmdSendList;
        private readonly SynchronizedCollection<MercuryCmd> _failedMercCmds;
        private readonly SynchronizedCollection<MercuryCmd> _successfulMercCmds;
        /// <summary>
        /// Shared by Add and SendCommands so no command can be added while the outbound list is
        /// being enumerated and cleared.
        /// </summary>
        private readonly object _mAddSendLock;
        /// <summary>
        /// Set false when a send starts and true in FinishProcessing.
        /// </summary>
        private bool _bFinished;
        public delegate void FinishedProcessingHandler(object sender, bool success);

        /// <summary>
        /// Raised from FinishProcessing with the Success value at that moment, on whichever thread
        /// completed processing.
        /// </summary>
        public event FinishedProcessingHandler FinishedProcessing;

        /// <summary>
        /// Null when no log is given, in which case WriteLog does nothing.
        /// </summary>
        private readonly IDownloadLog _log;

        // We want ONE client everywhere.
        private static readonly Lazy<AccessSystemManagerClient> _onlyOneConnection = new Lazy<AccessSystemManagerClient>(
            () => new AccessSystemManagerClient());

        /// <summary>
        /// Lazy&lt;T&gt; in its default mode runs the factory once even under concurrent first
        /// access, so every manager built without a client shares one instance.
        /// </summary>
        private static AccessSystemManagerClient OnlyOneConnection => _onlyOneConnection.Value;

        // Success - no failures and no pending
        public bool Success
        {
            get
            {
                // For example, zero failures with one pending gives false, and zero failures with
                // none pending gives true; a manager that never had commands added also reports
                // true.
                var success = (_failedMercCmds.Count <= 0);
                if (_pendingMercCmds.Count > 0)
                    success = false;

                return success;
            }
        }

        /// <summary>
        /// ToArray returns a snapshot, so callers can enumerate it while results keep arriving.
        /// </summary>
        public MercuryCmd[] CmdSuccesses => _successfulMercCmds.ToArray();

        public bool HasSuccesses => _successfulMercCmds.Any();

        public MercuryCmd[] CmdFailures => _failedMercCmds.ToArray();

        public bool HasFailures => _failedMercCmds.Any();

        public IEnumerable<MercuryCmd> CmdPending => _pendingMercCmds.ToArray();

        public bool HasPending => _pendingMercCmds.Any();

        // returns true if the Mercury commands were processed
        public bool Finished => _bFinished;

        public MercuryCmdManager()
            : this(OnlyOneConnection) { }

        /// <summary>
        /// Chains to the parameterless constructor, so it also uses the shared client and connects
        /// it before the log is assigned.
        /// </summary>
        public MercuryCmdManager(IDownloadLog log)
            : this()
        {
            _log = log;
        }

        /// <summary>
        /// Separate from _mAddSendLock so results can be recorded for commands while another thread
        /// is queuing.
        /// </summary>
        private readonly object _cmdProcessingLock = new object();

        [Localizable(false)]
        public MercuryCmdManager(AccessSystemManagerClient asmClient)
        {
            try
            {
                _mercCmdSendList = new SynchronizedCollection<MercuryCmd>();
                _pendingMercCmds = new SynchronizedCollection<MercuryCmd>();
                _failedMercCmds = new SynchronizedCollection<MercuryCmd>();
                _successfulMercCmds = new SynchronizedCollection<MercuryCmd>();

                _bFinished = false;

                _mAddSendLock = new object();

                _mAsmService = asmClient;

                // Connect is called on every construction, including on the shared client each
                // time a parameterless manager is made.
                _mAsmService.Connect();
            }
            catch (Exception ex)
            {
                // The exception is traced and rethrown unchanged, so construction still fails for
                // the caller.
                ex.WriteToTrace();
                throw;
            }
        }

        #region Member command methods

        // Add a command to the send queue
        [Localizable(false)]
        public void Add(MercuryCmd command)
        {
            try
            {
                lock (_mAddSendLock)
                {
                    // Gives the command a reference back to the manager it was queued on.
                    command.Parent = this;

                    _pendingMercCmds.Add(command);

                    // The command is added to both collections under the same lock, so a send
                    // never sees it outbound without it also being pending.
                    _mercCmdSendList.Add(command);
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                // When the handler returns false the exception is swallowed and Add returns
                // normally.
                if(AppContext.One.ExHandler.Handle(e))
                    throw;
            }
        }

        // Records the result of a processed command and finishes once all commands are processed
        [Localizable(false)]
        public void CmdProcessing(MercuryCmd cmdToProcess)
        {
            try
            {
                lock (_cmdProcessingLock)
                {
                    // Removed before the count check below, so the last reported command brings
                    // the count to zero.
                    _pendingMercCmds.Remove(cmdToProcess);

                    if (cmdToProcess.CommandSuccess)
                    {
                        _successfulMercCmds.Add(cmdToProcess);
                        // log the response
                        WriteLog(cmdToProcess, true);
                    }
                    else
                    {
                        _failedMercCmds.Add(cmdToProcess);
                        // log the response
                        WriteLog(cmdToProcess, false);
                    }

                    // For example, with three commands queued, the third report triggers
                    // completion.
                    if (_pendingMercCmds.Count == 0)
                        FinishProcessing();
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                if(AppContext.One.ExHandler.Handle(e))
                    throw;
            }
        }

        // Method to call on the invoking instance when SendCommands is called synchronously
        [Localizable(false)]
        public void SendCommandsGetResults(int nTimeout)
        {
            try
            {
                // Created before sending so a completion that happens during SendCommands already
                // sets it, and WaitOne then returns at once.
                _arFinishedEvent = new AutoResetEvent(false);

                SendCommands();

                // Waits up to nTimeout milliseconds; a timeout is not reported here, so callers
                // check Finished or HasPending afterwards.
                _arFinishedEvent.WaitOne(nTimeout, false);
            }

            catch (Exception e)
            {
                // Exceptions are traced and not rethrown here, unlike in the other public methods.
                e.WriteToTrace();
            }
            finally
            {
                // Cleared so that completions after the wait has ended do not signal a handle
                // nobody is waiting on.
                _arFinishedEvent = null;
            }
        }

        // Public method to send command list
        [Localizable(false)]
        public void SendCommandsGetResultsAsync(int nTimeout, AsyncCallback handleResult)
        {
            try
            {
                // Construct an instance of our VoidIntSignatureHandler delegate referring
                // to our local SendCommandsGetResults method
                var threadMethod = new VoidIntSignatureHandler(SendCommandsGetResults);

                // Construct the async state to be used in the callback method.
                // Since we pass threadMethod as a state property no other state information 
                // is required
                var threadState =
                    new MercuryCmdManagerAsyncState(threadMethod, this);

                // Using all of the built up state and passed in call back method:
                // Invoke the delegate for this Mercury Cmd Manager instance asynchronously 
                threadMethod.BeginInvoke(nTimeout, handleResult, threadState);
            }
            catch (Exception e)
            {
                // Only failures in starting the asynchronous call arrive here; exceptions inside
                // SendCommandsGetResults are handled there.
                e.WriteToTrace();
            }
        }


        // Send single command and get results
        [Localizable(false)]
        public bool SendSingleCommandGetResults(MercuryCmd cmdToSend, int nTimeout)
        {
            var bSuccess = false;

            try
            {
                // Both collections must be empty, so a single command's result cannot be mixed
                // with an unfinished batch.
                if (_mercCmdSendList.Count > 0 || _pendingMercCmds.Count > 0)
                    throw new OperationCanceledException("Unable to send single commands until the outbound and pending commands have been cleared.");
                if (cmdToSend == null)
                    throw new ArgumentNullException(nameof(cmdToSend));

                Add(cmdToSend);
                SendCommandsGetResults(nTimeout);

                // Success covers the whole manager, so failures kept from earlier sends still make
                // this false.
                bSuccess = Success;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return bSuccess;
        }


        // Send single command and get results asynchronously
        [Localizable(false)]
        public void SendSingleCommandGetResultsAsync(MercuryCmd cmdToSend, int nTimeout, AsyncCallback methodToHandleResult)
        {
            try
            {
                // Same precondition as the synchronous version, but this returns before the
                // result; the callback is invoked once SendCommandsGetResults ends.
                if (_mercCmdSendList.Count > 0 || _pendingMercCmds.Count > 0)
                    throw new OperationCanceledException("Unable to send single commands until the outbound and pending commands have been cleared.");
                if (cmdToSend == null)
                    throw new ArgumentNullException("cmdToSend");

                Add(cmdToSend);
                SendCommandsGetResultsAsync(nTimeout, methodToHandleResult);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
        }

        /// <summary>
        /// Removes entries that are the same instance as cmd and whose card create or delete
        /// payload carries the given card number, iterating backwards so RemoveAt does not shift
        /// entries not yet visited.
        /// </summary>
        public void RemoveCardCommandFromFailedQueue(long cardnumber, MercuryCmd cmd)
        {
            for (int i = _failedMercCmds.Count - 1; i >= 0; i--)
            {
                var testcmd = _failedMercCmds[i];
                if (ReferenceEquals(testcmd, cmd))
                {
                    if (cmd.Command is MERC_CMD_CARD_CREATE)
                    {
                        if (((MERC_CMD_CARD_CREATE)cmd.Command).card_number == cardnumber)
                            _failedMercCmds.RemoveAt(i);
                    }
                    if (cmd.Command is MERC_CMD_CARD_DELETE)
                    {
                        if (((MERC_CMD_CARD_DELETE)cmd.Command).CardNumber == cardnumber)
                            _failedMercCmds.RemoveAt(i);
                    }
                }  
            }
        }

        #endregion

        #region Private members/methods

        // Actual method posts commands
        [Localizable(false)]
        private void SendCommands()
        {
            try
            {
                // Held for the whole posting loop, so Add blocks until the outbound list has been
                // cleared.
                lock (_mAddSendLock)
                {
                    _bFinished = false;

                    foreach (var mercCmd in _mercCmdSendList)
                    {
                        // A failed post replaces the command's status with a failed status whose
                        // NAK reason is XX_NONE_.
                        var postResult = _mAsmService.ProcessCommand(mercCmd);
                        if (!postResult.Success)
                        {
                            Trace.WriteLine("Generating the command status failure");
                            // The command post failed, assume a general failure
                            // Rationale: It's not exactly accurate to mark the command success as false
                            // because possibly the command was successfully posted but failed at the Mercury level for other reasons
                            mercCmd.CmdStatus = new SCPReplyCmndStatus(false, 0, Resources.Command_Failed_To_Post__Check_the_NAK_Reason_for_more_details, new SCPReplyNAK(NAKReasons.XX_NONE_));
                        }
                    }

                    // Cleared only after every command was posted; the commands remain pending
                    // until reported.
                    _mercCmdSendList.Clear();
                }

                // Covers the cases where every command was already reported during posting or
                // nothing was queued, so a synchronous caller is released instead of waiting out
                // the timeout; the _bFinished check avoids finishing twice when CmdProcessing
                // already did.
                lock (_cmdProcessingLock)
                {
                    if (_pendingMercCmds.Count == 0 && !_bFinished)
                        FinishProcessing();
                }

            }
            catch (Exception e)
            {
                e.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(e))
                    throw;
            }
        }


        [Localizable(false)]
        private void WriteLog(MercuryCmd cmd, bool isSuccess)
        {
            if (_log != null)
            {
                // get the command name
                var type = cmd.Command.GetType();
                // The log text starts with the current short time, and the command's field names
                // and values are appended to it.
                var name = DateTime.Now.ToShortTimeString();

                // cycle through and get each field of the command
                var members = type.FindMembers(MemberTypes.All, BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static, DelegateToSearchCriteria, "Who Cares");

                // Success entries separate fields with "<br />", failure entries with spaces, and
                // only failures include the post result details.
                if (isSuccess)
                {
                    // get all variables for the success
                    foreach (var item in members)
                        name += "<br />" + item.Name + " - " + type.GetField(item.Name).GetValue(cmd.Command);

                    // log it
                    _log.WriteSuccess(name);
                }
                else
                {
                    // get all variables for the failure
                    foreach (var item in members)
                        name += " " + item.Name + " - " + type.GetField(item.Name).GetValue(cmd.Command);

                    if (cmd.PostResult != null)
                    {
                        name += "Post Result:" + cmd.PostResult.Success;
                        if (cmd.PostResult.Success == false)
                        {
                            name += "Reason for Post Failure: " + cmd.PostResult.ReasonForFailedPost;
                        }
                    }
                    else
                    {
                        // Reached when the command carries no post result at all.
                        name += "Reason for Post Failure: the Post Result information is empty (PostResult is null). For more information see trace log or contact a system administrator.";
                    }

                    // log it
                    _log.WriteFailure(name);
                }
            }
        }

        /// <summary>
        /// Returns true for fields only and ignores objSearch.
        /// </summary>
        private static bool DelegateToSearchCriteria(MemberInfo objMemberInfo, object objSearch)
        {
            return objMemberInfo.MemberType == MemberTypes.Field;
        }

        /// <summary>
        /// Both callers hold _cmdProcessingLock, so the flag, the signal and the event happen
        /// together for one completion.
        /// </summary>
        private void FinishProcessing()
        {
            _bFinished = true;

            if (_arFinishedEvent != null)
                _arFinishedEvent.Set();

            // Passes Success as evaluated now, which includes failures from earlier sends.
            OnFinishedProcessing(Success);
        }

        protected virtual void OnFinishedProcessing(bool bSuccess)
        {
            // With no subscribers the event is null and nothing is raised.
            if (FinishedProcessing != null)
                FinishedProcessing(this, bSuccess);
        }

        #endregion
    }
}
