/*
 * Shared helpers for the alarm acknowledge and clear commands. They provide a modal login prompt
 * that yields the principal entered, the creation of a note bound to an alarm record, and the
 * choice of user id to record as author.
 */
using System;
using System.Security.Principal;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand.AlarmAcknowledge
{
    public class CommandAcknowledgeBase : CustomCommandBase
    {
        protected DialogResult DoAuthentication(string warningMsg, out IPrincipal principal)
        {
            // principal is set only when the dialog returns OK. Cancel or any other result leaves
            // it null, and the dialog result is returned either way.
            principal = null;
            using (AuthenticateUser showAuthenticateScreen = new AuthenticateUser())
            {
                showAuthenticateScreen.FormCaption = ResConstants.RequiresUserAndPassword;
                showAuthenticateScreen.UserName = AppContext.One.Settings.Username;
                showAuthenticateScreen.ShowWarningMessage = true;
                showAuthenticateScreen.WarningMessage = warningMsg;
                DialogResult ret = showAuthenticateScreen.ShowDialog(this.Owner);
                if (ret == DialogResult.OK)
                {
                    principal = showAuthenticateScreen.UserPrincipal;
                }

                return ret;
            }
        }

        protected static AlarmAckNote CreateNewNote(AlarmAckTransactionRecord transRec)
        {
            AlarmAckNote alarmAckNote = null;
            long alarmAckNoteId = Lookup.FindNextBigIntDatabaseId("AlarmAckNote", "AlarmAckNote_ID");
            // -1 from the id lookup means no id was obtained; in that case no note is built and
            // null is returned.
            if (alarmAckNoteId != -1)
            {
                alarmAckNote = new AlarmAckNote(alarmAckNoteId, transRec.AlarmAckID);
                alarmAckNote.AlarmAckId = transRec.AlarmAckID;
                // The note copies the source and transaction type from the record's AckTrigger.
                alarmAckNote.SourceType = transRec.AckTrigger.SourceType;
                alarmAckNote.TransactionType = transRec.AckTrigger.TransactionType;
            }

            return alarmAckNote;
        }

        protected static Guid GetUserId(IPrincipal principal)
        {
            // A null principal falls back to the current thread principal. Either identity must be
            // an IDIdentity, or the cast throws InvalidCastException.
            if (principal == null)
            {
                return ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId;
            }
            else
            {
                return ((IDIdentity)principal.Identity).UserId;
            }
        }
    }
}
