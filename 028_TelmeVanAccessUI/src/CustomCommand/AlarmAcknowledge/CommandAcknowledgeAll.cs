/*
 * Acknowledges every alarm record in a supplied list that is not yet acknowledged and whose
 * priority allows acknowledge-all. AcknowledgeAll first sorts the records, collecting the notes to
 * create and whether a login is needed. It then shows the notes dialog and then the login dialog,
 * and writes the records only if neither dialog was cancelled. AcknowledgeAlarmAll picks, for each
 * record, whether the authenticated principal or the current thread principal is recorded as
 * author, and AcknowledgeAlarm stamps and saves each record. Records that could not be included
 * are reported in one message afterwards.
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
    public class CommandAcknowledgeAll : CommandAcknowledgeBase
    {
        /// <summary>
        /// Command execute method.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="param">List of AlarmAckTransactionRecord objects</param>
        [Localizable(false)]
        public override bool Execute<T>(T param)
        {
            // Any exception from the whole flow is traced and reported as false. This includes the
            // one raised when param is not a List<AlarmAckTransactionRecord>, because the cast
            // then yields null and the loop throws.
            bool ret = false;
            try
            {
                ret = AcknowledgeAll(param as List<AlarmAckTransactionRecord>);
            }
            catch (Exception ex)
            {
                TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(ex);
            }
            return ret;
        }

        [Localizable(false)]
        private bool AcknowledgeAll(List<AlarmAckTransactionRecord> tranRecords)
        {
            bool success = false;
            bool someNotAcknowledgeable = false;
            bool userAuthRequired = false;
            List<AlarmAckTransactionRecord> ackAllTransactions = new List<AlarmAckTransactionRecord>();
            List<AlarmAckNote> alarmAckNotes = new List<AlarmAckNote>();
            // Both results start as Ignore, so a dialog that is never shown counts as not
            // cancelled in every check below.
            DialogResult addNotesResult = DialogResult.Ignore;
            DialogResult authResult = DialogResult.Ignore;
            // Stays null unless the login dialog returns OK; GetUserId falls back to the current
            // thread principal for a null principal.
            IPrincipal authenticationPrincipal = null;

            foreach (AlarmAckTransactionRecord transactionRecord in tranRecords)
            {
                // Records whose AckClearedID is already 1, the value AcknowledgeAlarm writes, are
                // skipped silently and are not counted as unacknowledgeable.
                if (transactionRecord.AckClearedID != 1)
                {
                    if (transactionRecord.AckPriority.AllowAcknowledgeAll)
                    {
                        ackAllTransactions.Add(transactionRecord);
                        // Notes and a login are only demanded for priorities that allow neither
                        // one-step acknowledge nor clear-all. Example: a priority with
                        // AllowAcknowledgeAll and RequiresNotes set and both other flags false
                        // adds one note to the dialog.
                        if (!transactionRecord.AckPriority.AllowOneStepAcknowledge && !transactionRecord.AckPriority.AllowClearAll)
                        {
                            if (transactionRecord.AckPriority.RequiresNotes)
                            {
                                AlarmAckNote alarmAckNote = CreateNewNote(transactionRecord);
                                alarmAckNotes.Add(alarmAckNote);
                            }
                            if (transactionRecord.AckPriority.RequiresUserAndPassToAcknowledge)
                            {
                                // One record needing credentials is enough to prompt once for the
                                // whole batch.
                                userAuthRequired = true;
                            }
                        }
                    }
                    else
                    {
                        // Such records are left untouched; the flag only triggers the warning
                        // shown after a successful run.
                        someNotAcknowledgeable = true;
                    }
                }
            }

            // The notes dialog appears only when at least one note was created, and all the notes
            // are edited together in it.
            if (alarmAckNotes.Count > 0)
            {
                using (AddNotesToAlarm showAddNotesScreen = new AddNotesToAlarm(alarmAckNotes, true, ResUI.AddNotesToAlarmAcknowledgeAllWarningMessage))
                {
                    addNotesResult = showAddNotesScreen.ShowDialog(this.Owner);
                }
            }

            // Once the notes dialog is cancelled the login prompt is skipped, so the run ends
            // without asking for credentials.
            if (userAuthRequired && addNotesResult != DialogResult.Cancel)
            {
                authResult = DoAuthentication(ResUI.AuthenticateDialogAcknowledgeAllWarningMessage, out authenticationPrincipal);
            }

            // When no notes and no login were needed, both results are still Ignore and the batch
            // is written directly.
            if (authResult != DialogResult.Cancel && addNotesResult != DialogResult.Cancel)
            {
                AcknowledgeAlarmAll(ackAllTransactions, authenticationPrincipal);
                if (someNotAcknowledgeable)
                {
                    ShowMessage(ResUI.NotAllAlarmsAreAcknowledgedMessage, ResUI.NotAllAlarmsAreAcknowledgedTitle);
                }
                success = true;
            }
            else if (addNotesResult != DialogResult.Cancel && authResult == DialogResult.Cancel)
            {
                // the user pushed ok on the note input screen if we get here but cancelled
                // on the security / user input
                try
                {
                    // Notes confirmed in the dialog are deleted because the batch is not
                    // acknowledged; a failure here is only traced.
                    alarmAckNotes.ForEach(n => n.Delete());
                }
                catch (Exception ex)
                {
                    TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(ex);
                }
            }

            return success;
        }

        private static void AcknowledgeAlarmAll(List<AlarmAckTransactionRecord> ackAllTransactions, IPrincipal ackAllPrincipal)
        {
            foreach (AlarmAckTransactionRecord transactionRecord in ackAllTransactions)
            {
                // This repeats the condition that set userAuthRequired, so only those records
                // carry the authenticated user as author.
                if (transactionRecord.AckPriority.RequiresUserAndPassToAcknowledge
                    && !transactionRecord.AckPriority.AllowOneStepAcknowledge
                    && !transactionRecord.AckPriority.AllowClearAll)
                {
                    AcknowledgeAlarm(ackAllPrincipal, transactionRecord);
                }
                else
                {
                    AcknowledgeAlarm(Thread.CurrentPrincipal, transactionRecord);
                }
            }
        }

        private static void AcknowledgeAlarm(IPrincipal principal, AlarmAckTransactionRecord transRecord)
        {
            // The local and UTC acknowledge times come from two separate DateTime.Now reads, so
            // they can differ by a few ticks.
            transRecord.AckDateTime = DateTime.Now;
            transRecord.AckGMTDateTime = DateTime.Now.ToUniversalTime();
            // Acknowledging resets any cleared time and cleared author before Update saves the
            // record with AckClearedID set to 1.
            transRecord.ClearedDateTime = DataConstants.NullDateTime;
            transRecord.ClearedGMTDateTime = DataConstants.NullDateTime;
            transRecord.Author = GetUserId(principal);
            transRecord.ClearedAuthor = Guid.Empty;
            transRecord.AckClearedID = 1;
            transRecord.Update();
        }
    }
}
