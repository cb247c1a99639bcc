/*
 * Shows one alarm acknowledgement record (its transaction description, instructions and note
 * history) and lets the operator add notes, acknowledge the alarm or clear it. The record passed
 * to the constructor is kept for the dialog's whole life and is changed in place by
 * AcknowledgeAlarm and ClearAlarm, which save it and then close the form. Each button handler
 * first checks the role of the current thread principal, or of a user who logs in through
 * AuthenticateUser, before the matching *UsingSecurityRights method applies the priority's rules.
 * AlarmAckUpdated tells the caller whether a note was saved or the record was updated.
 */
using TelmeVan.Extensions;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Security.Principal;
using System.Threading;
using System.Web.Security;
using System.Windows.Forms;

using TelmeVan.Access;

namespace TelmeVan.AccessUI
{
    public partial class AcknowledgeAlarmDialog : Form
    {
        /// <summary>
        /// The record being worked on; the acknowledge and clear paths change its fields and call
        /// Update on it directly.
        /// </summary>
        private AlarmAckTransactionRecord _ackTranRecord;
        /// <summary>
        /// Set by a saved note, acknowledge or clear, and never reset, so one successful action is
        /// enough to report a change.
        /// </summary>
        private bool _alarmAckUpdated = false;

        private AlarmAckTransactionRecord TransactionRecord
        {
            get { return _ackTranRecord; }
            set { _ackTranRecord = value; }
        }

        /// <summary>
        /// True once the grid holds at least one row, so it only sees notes that have been reloaded
        /// from the database, not ones still being edited.
        /// </summary>
        private bool HasNotes
        {
            get
            {
                return (this._gridResponse.Rows.Count > 0);
            }
        }

        /// <summary>
        /// Read by the caller after the dialog closes, to decide whether the alarm data needs
        /// refreshing.
        /// </summary>
        public bool AlarmAckUpdated
        {
            get { return _alarmAckUpdated; }
        }

        //shouldn't be needed, left for the forms designer
        public AcknowledgeAlarmDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Fills the read-only fields and the note grid from the record, and disables Acknowledge
        /// when the record already has AckClearedID 1.
        /// </summary>
        public AcknowledgeAlarmDialog(AlarmAckTransactionRecord tranRecord)
            : this()
        {
            this.TransactionRecord = tranRecord;

            _txtTransactionDescription.Text = tranRecord.TranCodeDescription;

            // Loads the instruction by the ID held on the record's trigger so its text can be
            // shown.
            AlarmAckInstruction instruct = new AlarmAckInstruction(tranRecord.AckTrigger.AlarmAckInstructionID);
            _txtInstructions.Text = instruct.InstructionText;
           
            // Binds the note history before the form is shown, so HasNotes is correct from the
            // first click.
            this.ReadNotesListFromDatabase(tranRecord.AlarmAckID);

            // The Clear button stays enabled here, since clearing an acknowledged alarm is still
            // allowed.
            if (AlreadyAcknowleged(tranRecord))
            { 
                _cmdAcknowledge.Enabled = false;
            }

            ((RolePrincipal)(Thread.CurrentPrincipal)).SetDirty();
        }

        /// <summary>
        /// Asks the database for every note on this alarm and binds the result to the grid, using
        /// the Designer's columns (NoteDateTime, NoteGmtDateTime, NoteData) instead of generated
        /// ones.
        /// </summary>
        private void ReadNotesListFromDatabase(long alarmAckId)
        {
            using (var dc = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var list = dc.ID_AlarmAckNoteGetAllNotesForAlarm(alarmAckId);
                _gridResponse.AutoGenerateColumns = false;
                _gridResponse.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                // Clears the earlier binding before the fresh list is attached, so a reload after
                // adding a note replaces the rows.
                _gridResponse.DataSource = null;
                _gridResponse.DataSource = list;
            }
        }

        /// <summary>
        /// Reserves the next AlarmAckNote_ID and builds a note tied to this alarm; returns null
        /// when the lookup gives -1.
        /// </summary>
        private AlarmAckNote CreateNewNote()
		{
			AlarmAckNote note = null;

			// get the next primary key value and create new note object
			long nextId = Lookup.FindNextBigIntDatabaseId( "AlarmAckNote", "AlarmAckNote_ID");
			// -1 is the lookup's value for "no ID found", and in that case no note object is
			// built.
			if (nextId != -1)
			{
				note = new AlarmAckNote( nextId, this.TransactionRecord.AlarmAckID );
			}
			
			return note;
		}

        /// <summary>
        /// Stamps the record as acknowledged by the given principal, in local and UTC time, resets
        /// every cleared field, saves it and closes the form.
        /// </summary>
        private void AcknowledgeAlarm(IPrincipal principal, AlarmAckTransactionRecord transRecord)
        {
            transRecord.AckDateTime = System.DateTime.Now;
            transRecord.AckGMTDateTime = System.DateTime.Now.ToUniversalTime();
            // Acknowledging wipes any earlier clear data, so the record holds only the new
            // acknowledgement.
            transRecord.ClearedDateTime = DataConstants.NullDateTime;
            transRecord.ClearedGMTDateTime = DataConstants.NullDateTime;
            transRecord.Author = ((TelmeVan.Common.Security.IDIdentity)(principal.Identity)).UserId;
            transRecord.ClearedAuthor = Guid.Empty;
            // 1 is the value AlreadyAcknowleged and the clear path test for an acknowledged
            // record.
            transRecord.AckClearedID = 1;
            transRecord.Update();

            // Set before the form closes, so the caller sees the change even though
            // _cmdCancel_Click sets DialogResult to Cancel.
            _alarmAckUpdated = true;
            _cmdCancel_Click(this, new EventArgs());
        }

        /// <summary>
        /// Stamps the clear time and author, moves AckClearedID to its cleared state, saves and
        /// closes the form.
        /// </summary>
        private void ClearAlarm(IPrincipal principal, AlarmAckTransactionRecord transRecord)
        {
            transRecord.ClearedDateTime = System.DateTime.Now;
            transRecord.ClearedGMTDateTime = System.DateTime.Now.ToUniversalTime();
            transRecord.ClearedAuthor = ((TelmeVan.Common.Security.IDIdentity)(principal.Identity)).UserId;
            // An acknowledged record (1) becomes 3; any other value, for example an alarm cleared
            // in one step without being acknowledged, becomes 2.
            if (transRecord.AckClearedID == 1)
                transRecord.AckClearedID = 3;
            else
                transRecord.AckClearedID = 2;
            transRecord.Update();

            _alarmAckUpdated = true;
            _cmdCancel_Click(this, new EventArgs());
        }

        /// <summary>
        /// Applies the priority's acknowledge rules for a principal that already holds the
        /// acknowledge role and returns whether the record was saved; the order is one-step, then
        /// notes, then re-entry of credentials.
        /// </summary>
        private bool AcknowledgeAlarmUsingSecurityRights(RolePrincipal curPrincipal, AlarmAckTransactionRecord transRecord)
        {
            AuthenticateUser userAuthenticate = new AuthenticateUser();
            bool alarmAcknowledged = false;

            // One-step acknowledge needs both the user's role and the priority's permission, and
            // it skips the notes check that follows.
            if (curPrincipal.IsInRole(RoleName.OneStepAck) & transRecord.AckPriority.AllowOneStepAcknowledge)
            {
                AcknowledgeAlarm(curPrincipal, transRecord);
                alarmAcknowledged = true;
            }
			else if (transRecord.AckPriority.RequiresNotes && !HasNotes)
            {
                // The dialog stays open, so the user can add a note and try again.
                MessageBox.Show(this, ResConstants.AlarmAckMessageRequiresNotes, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else if (transRecord.AckPriority.RequiresUserAndPassToAcknowledge)
            {
                // Equal IDs mean nobody has logged in yet for this action, so the user must type
                // the password again, with the name filled in; a principal that differs has just
                // logged in through the click handler.
                if (((TelmeVan.Common.Security.IDIdentity)(Thread.CurrentPrincipal.Identity)).UserId == ((TelmeVan.Common.Security.IDIdentity)(curPrincipal.Identity)).UserId)
                {
                    userAuthenticate.FormCaption = ResConstants.RequiresUserAndPassword;
                    userAuthenticate.UserName = AppContext.One.Settings.Username;

                    DialogResult result = userAuthenticate.ShowDialog(this);

                    if (result == DialogResult.OK)
                    {
                        if (userAuthenticate.UserPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                        {
                            AcknowledgeAlarm(userAuthenticate.UserPrincipal, transRecord);
                            alarmAcknowledged = true;
                        }
                        else
                        {
                            MessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                }
                else
                {
                    if (Thread.CurrentPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                    {
                        AcknowledgeAlarm(Thread.CurrentPrincipal, transRecord);
                        alarmAcknowledged = true;
                    }
                    else
                    {
                        AcknowledgeAlarm(curPrincipal, transRecord);
                        alarmAcknowledged = true;
                    }
                }
            }
            else
            {
                if (Thread.CurrentPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                {
                    AcknowledgeAlarm(Thread.CurrentPrincipal, transRecord);
                    alarmAcknowledged = true;
                }
                else
                {
                    AcknowledgeAlarm(curPrincipal, transRecord);
                    alarmAcknowledged = true;
                }
            }

            return alarmAcknowledged;
        }

        /// <summary>
        /// Same structure as the acknowledge path for clearing, with one more rule: unless one-step
        /// clear applies, the record must already be acknowledged.
        /// </summary>
        private bool ClearAlarmUsingSecurityRights(RolePrincipal curPrincipal, AlarmAckTransactionRecord transRecord)
        {
            AuthenticateUser userAuthenticate = new AuthenticateUser();
            bool alarmCleared = false;

            // One-step clear can run on a record that was never acknowledged, which is how
            // AckClearedID can become 2.
            if (curPrincipal.IsInRole(RoleName.OneStepClear) & transRecord.AckPriority.AllowOneStepClear)
            {
                ClearAlarm(curPrincipal, transRecord);
                alarmCleared = true;
            }
            else if (transRecord.AckClearedID != 1)
            {
                // Blocks clearing until AckClearedID is 1, so the normal path always acknowledges
                // first.
                MessageBox.Show(this, ResConstants.MustAcknowledgeFirst, 
                    ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else if (transRecord.AckPriority.RequiresNotes && !HasNotes)
            {
                MessageBox.Show(this, ResConstants.AlarmAckMessageRequiresNotes, 
                    ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else if (transRecord.AckPriority.RequiresUserAndPassToClear)
            {
                if (((TelmeVan.Common.Security.IDIdentity)(Thread.CurrentPrincipal.Identity)).UserId == ((TelmeVan.Common.Security.IDIdentity)(curPrincipal.Identity)).UserId)
                {
                    userAuthenticate.FormCaption = ResConstants.RequiresUserAndPassword;
                    userAuthenticate.UserName = AppContext.One.Settings.Username;

                    DialogResult result = userAuthenticate.ShowDialog(this);

                    if (result == DialogResult.OK)
                    {
                        if (userAuthenticate.UserPrincipal.IsInRole(RoleName.AllowedToClearAlarmAcknowledgements))
                        {
                            ClearAlarm(userAuthenticate.UserPrincipal, transRecord);
                            alarmCleared = true;
                        }
                        else
                        {
                            MessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                }
                else
                {
                    ClearAlarm(curPrincipal, transRecord);
                    alarmCleared = true;
                }
            }
            else
            {
                ClearAlarm(curPrincipal, transRecord);
                alarmCleared = true;
            }

            return alarmCleared;
        }

        /// <summary>
        /// Reads state from AckClearedID only: 1 counts as acknowledged, while 2, 3 and anything
        /// else do not.
        /// </summary>
        private static bool AlreadyAcknowleged(AlarmAckTransactionRecord ackRecord)
        {
            bool alreadyAcknowledged = ackRecord.AckClearedID == 1;
            return alreadyAcknowledged;
        }

        #region Form Events

		/// <summary>
		/// Opens AddNotesToAlarm for a new note on this alarm, then reloads the grid whatever the
		/// result, so HasNotes and the history match the database.
		/// </summary>
		private void _cmdAddNotes_Click(object sender, EventArgs e)
		{
			var note = this.CreateNewNote();
			// Fills in the alarm ID and the trigger's source and transaction types, which the new
			// note carries with it.
			note.AlarmAckId = this.TransactionRecord.AlarmAckID;
            note.SourceType = this.TransactionRecord.AckTrigger.SourceType;
            note.TransactionType = this.TransactionRecord.AckTrigger.TransactionType;

			// display the dialog to save the notes
			using (AddNotesToAlarm acknowledgeTypeDialog = new AddNotesToAlarm(note))
			{
				DialogResult result = acknowledgeTypeDialog.ShowDialog();

				if (result == DialogResult.OK)
				{
					this._alarmAckUpdated = true;
				}
			}

            // Reloading also triggers SelectionChanged, which can resize the form for the first
            // row's note.
            ReadNotesListFromDatabase(this.TransactionRecord.AlarmAckID);
		}

        [Localizable(false)]
        private void _cmdAcknowledge_Click(object sender, EventArgs e)
        {
            try
            {
                // The current principal must be a RolePrincipal; any other type throws, and the
                // catch below reports it.
                RolePrincipal principal = (RolePrincipal)(Thread.CurrentPrincipal);
                AuthenticateUser userAuthenticate = new AuthenticateUser();
                bool alarmAcknowledged = false;

                // A user without the role is asked to log in as someone else, and that user's
                // principal is the one checked and recorded as author.
                if (principal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                {
                    alarmAcknowledged = AcknowledgeAlarmUsingSecurityRights(principal, this._ackTranRecord);
                }
                else
                {
                    userAuthenticate.FormCaption = ResConstants.EnterCredentials;

                    DialogResult result = userAuthenticate.ShowDialog(this);

                    if (result == DialogResult.OK)
                    {
                        if (userAuthenticate.UserPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                        {
                            alarmAcknowledged = AcknowledgeAlarmUsingSecurityRights(userAuthenticate.UserPrincipal, this._ackTranRecord);
                        }
                        else
                        {
                            MessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                }

                // Only a saved record sets OK here; the form has already been closed by
                // _cmdCancel_Click, and this assignment replaces the Cancel it set.
                if (alarmAcknowledged)
                {
                    this.DialogResult = DialogResult.OK;
                }
            }
            catch (Exception ex)
            {
                // Every failure, including a failed database update, is traced and shown as a
                // message box, and the dialog stays open.
                ex.WriteToTrace();

                MessageBox.Show("Description: " + ex.Message, "Source: " + ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        [Localizable(false)]
        private void _cmdClearAlarm_Click(object sender, EventArgs e)
        {
            try
            {
                RolePrincipal principal = (RolePrincipal)(Thread.CurrentPrincipal);
                AuthenticateUser userAuthenticate = new AuthenticateUser();
                bool alarmCleared = false;

                if (principal.IsInRole(RoleName.AllowedToClearAlarmAcknowledgements))
                {
                    alarmCleared = ClearAlarmUsingSecurityRights(principal, this._ackTranRecord);
                }
                else
                {
                    userAuthenticate.FormCaption = ResConstants.EnterCredentials;

                    DialogResult result = userAuthenticate.ShowDialog(this);

                    if (result == DialogResult.OK)
                    {
                        if (userAuthenticate.UserPrincipal.IsInRole(RoleName.AllowedToClearAlarmAcknowledgements))
                        {
                            alarmCleared = ClearAlarmUsingSecurityRights(userAuthenticate.UserPrincipal, this._ackTranRecord);
                        }
                        else
                        {
                            MessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                }

                if (alarmCleared)
                {
                    this.DialogResult = DialogResult.OK;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();

                MessageBox.Show("Description: " + ex.Message, "Source: " + ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Also used to close the form after acknowledge or clear; setting DialogResult and calling
        /// Close ends ShowDialog.
        /// </summary>
        private void _cmdCancel_Click(object sender, EventArgs e)
        {
            // the cancel button should always act as a cancel button
            this.DialogResult = DialogResult.Cancel;

            // close the form window
            this.Close();
        }

        private void _gridResponse_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // Column 2 is the notes column in the grid's Designer order, and a RowIndex of -1 is
            // the header row, so header clicks and other columns are ignored.
            if (e.ColumnIndex != 2 || e.RowIndex < 0)//notes text column
                return;
            DisplayNotesTextForDataRow(_gridResponse.Rows[e.RowIndex]);
        }

        private void _gridResponse_SelectionChanged(object sender, EventArgs e)
        {
            // With FullRowSelect the first selected row is taken, or null when nothing is
            // selected, which shrinks the form.
            var row = _gridResponse.SelectedRows.Cast<DataGridViewRow>().ToList().FirstOrDefault();
            DisplayNotesTextForDataRow(row);
        }

        #endregion Form Events

        /// <summary>
        /// Switches the form between its MinimumSize and MaximumSize to hide or show the full text
        /// of a note, which may be too long for the grid cell.
        /// </summary>
        private void DisplayNotesTextForDataRow(DataGridViewRow row)
        {
            // A missing row, a null value or an empty note all shrink the form and leave the text
            // box as it was.
            if (row == null || row.Cells[2].Value == null || String.IsNullOrEmpty(row.Cells[2].Value.ToString()))
            {
                this.Size = this.MinimumSize;
                return;
            }
            var text = row.Cells[2].Value.ToString();//notes text column
           
            _txtDisplayNoteText.Text = text;
            // Grows the form only after the text is set, so the larger layout shows the selected
            // note.
            this.Size = this.MaximumSize; 
        }
    }
}
