/*
 * Clears every alarm record in a supplied list whose priority allows clear-all, following the same
 * sequence as acknowledge-all. It sorts the records, gathers notes and whether a login is needed,
 * shows the notes dialog and then the login dialog, and writes only if neither was cancelled.
 * Unlike acknowledge-all, records are not filtered by their current AckClearedID. ClearAlarmAll
 * chooses the author principal for each record, and ClearAlarm stamps the times, sets the state
 * code and saves. Records that do not allow clear-all are left alone and reported afterwards.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Security.Principal;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand.AlarmAcknowledge
{
    public class CommandClearAll : CommandAcknowledgeBase
    {
        /// <summary>
        /// Command execute method.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="param">List of AlarmAckTransactionRecord objects</param>
        [Localizable(false)]
        public override bool Execute<T>(T param)
        {
            bool ret = false;
            // A param that is not a List<AlarmAckTransactionRecord> becomes null, so the loop
            // throws; the exception is traced and the result is false.
            try
            {
                ret = ClearAll(param as List<AlarmAckTransactionRecord>);
            }
            catch (Exception ex)
            {
                TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(ex);
            }
            return ret;
        }

        [Localizable(false)]
        private bool ClearAll(List<AlarmAckTransactionRecord> tranRecords)
        {
            bool success = false;
            bool someNotClearable = false;
            bool userAuthRequired = false;
            List<AlarmAckTransactionRecord> trclearAll = new List<AlarmAckTransactionRecord>();
            List<AlarmAckNote> alarmAckNotes = new List<AlarmAckNote>();
            // Ignore means the dialog was not shown, and every check below treats it as not
            // cancelled.
            DialogResult addNotesResult = DialogResult.Ignore;
            DialogResult authResult = DialogResult.Ignore;
            IPrincipal authenticationPrincipal = null;

            foreach (AlarmAckTransactionRecord transactionRecord in tranRecords)
            {
                // Every record is considered whatever its current AckClearedID; only the priority
                // decides whether it is included.
                if (transactionRecord.AckPriority.AllowClearAll)
                {
                    trclearAll.Add(transactionRecord);
                    // Notes and the login prompt apply only when the priority allows neither
                    // one-step clear nor acknowledge-all.
                    if (!transactionRecord.AckPriority.AllowOneStepClear && !transactionRecord.AckPriority.AllowAcknowledgeAll)
                    {
                        if (transactionRecord.AckPriority.RequiresNotes)
                        {
                            AlarmAckNote alarmAckNote = CreateNewNote(transactionRecord);
                            alarmAckNotes.Add(alarmAckNote);
                        }
                        if (transactionRecord.AckPriority.RequiresUserAndPassToClear)
                        {
                            // A single record that needs credentials causes one prompt for the
                            // whole batch.
                            userAuthRequired = true;
                        }
                    }
                }
                else
                {
                    someNotClearable = true;
                }
            }

            if (alarmAckNotes.Count > 0)
            {
                using (AddNotesToAlarm showAddNotesScreen = new AddNotesToAlarm(alarmAckNotes, true, ResUI.AddNotesToAlarmClearAllWarningMessage))
                {
                    addNotesResult = showAddNotesScreen.ShowDialog(this.Owner);
                }
            }

            // Cancelling the notes dialog skips the login prompt and ends the run with false.
            if (userAuthRequired && addNotesResult != DialogResult.Cancel)
            {
                authResult = DoAuthentication(ResUI.AuthenticateDialogClearAllWarningMessage, out authenticationPrincipal);
            }

            // This is also true when no dialog was needed, since both results then remain Ignore.
            if (authResult != DialogResult.Cancel && addNotesResult != DialogResult.Cancel)
            {
                ClearAlarmAll(trclearAll, authenticationPrincipal);
                if (someNotClearable)
                {
                    // The warning is shown only after the clearable records have been written.
                    ShowMessage(ResUI.NotAllAlarmsClearedMessage, ResUI.NotAllAlarmsClearedTitle);
                }
                success = true;
            }
            else if (addNotesResult != DialogResult.Cancel && authResult == DialogResult.Cancel)
            {
                // the user pushed ok on the note input screen if we get here but cancelled
                // on the security / user input
                try
                {
                    // Notes confirmed in the dialog are deleted because the batch was not cleared;
                    // any error is only traced.
                    alarmAckNotes.ForEach(n => n.Delete());
                }
                catch (Exception ex)
                {
                    TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(ex);
                }
            }

            return success;
        }

        private static void ClearAlarmAll(List<AlarmAckTransactionRecord> ackAllTransactions, IPrincipal ackAllPrincipal)
        {
            foreach (AlarmAckTransactionRecord transactionRecord in ackAllTransactions)
            {
                // This mirrors the condition that set userAuthRequired, so the authenticated
                // principal is the author only for records that required the login.
                if (transactionRecord.AckPriority.RequiresUserAndPassToClear
                    && !transactionRecord.AckPriority.AllowOneStepClear
                    && !transactionRecord.AckPriority.AllowAcknowledgeAll)
                {
                    ClearAlarm(ackAllPrincipal, transactionRecord);
                }
                else
                {
                    ClearAlarm(Thread.CurrentPrincipal, transactionRecord);
                }
            }
        }

        private static void ClearAlarm(IPrincipal principal, AlarmAckTransactionRecord transRecord)
        {
            // The acknowledge fields are left untouched; only the cleared times and the cleared
            // author change.
            transRecord.ClearedDateTime = DateTime.Now;
            transRecord.ClearedGMTDateTime = DateTime.Now.ToUniversalTime();
            transRecord.ClearedAuthor = GetUserId(principal);
            // A record at 1 becomes 3 and any other value becomes 2. Example: a record just
            // acknowledged by acknowledge-all goes from 1 to 3.
            if (transRecord.AckClearedID == 1)
            {
                transRecord.AckClearedID = 3;
            }
            else
            {
                transRecord.AckClearedID = 2;
            }
            transRecord.Update();
        }
    }
}
