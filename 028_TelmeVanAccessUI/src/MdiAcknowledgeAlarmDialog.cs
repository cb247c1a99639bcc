/*
 * Shows one alarm acknowledgement record in a dialog and lets the user act on it. The constructor
 * fills the description, the instruction text and the note history, using stored procedures on the
 * system database, and lists the plugins of the linked devices. Load then picks a plugin and
 * queues the creation of that plugin's action windows, which are hosted as MDI children. The
 * Acknowledge and Clear buttons check the roles of the thread principal, prompting through
 * AuthenticateUser when needed. They then hand off to the *UsingSecurityRights methods, which
 * apply the record's priority rules before AcknowledgeAlarm or ClearAlarm persist the record and
 * close the dialog. AlarmAckUpdated tells the caller whether anything was written.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Web.Security;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Threading;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.OtherDialogs.Alarm_Acknowledgement;
using TelmeVan.Common.Security;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Objects;
using WindowsMessageBox = System.Windows.Forms.MessageBox;
using Application = System.Windows.Forms.Application;
using FontStyle = System.Drawing.FontStyle;

namespace TelmeVan.AccessUI
{
    public partial class MdiAcknowledgeAlarmDialog : Form
    {
        /// <summary>
        /// Vertical position shared by every action window, in the units
        /// PluginWindowManager.ShowClientActionWindow takes.
        /// </summary>
        private const double TopOffset = 188;
        /// <summary>
        /// Left offset of every action window after the first. With three action ids the windows
        /// start at (0,188), (525,188) and (525,188), and the cascade in ShowChildrenWindows then
        /// rearranges them.
        /// </summary>
        private const double ChildWidth = 525;

        private AlarmAckTransactionRecord _ackTranRecord;
        /// <summary>
        /// Set by AcknowledgeAlarm, ClearAlarm, and by a note dialog that returns OK. It is never
        /// reset, so it stays true even if the user later cancels the dialog.
        /// </summary>
        private bool _alarmAckUpdated;
        private Dictionary<string, string> _pluginVariables;
        /// <summary>
        /// True from the constructor until BeginInitializeChildernWindows finishes. While it is
        /// true, SelectedIndexChanged returns early, so setting the selection in Load does not
        /// build the windows twice.
        /// </summary>
        private bool _linkedDevicesInitializing;
        /// <summary>
        /// Action ids of the plugin shown last; ShowChildrenWindows replaces them on each call.
        /// </summary>
        private short[] _actionIds;
        /// <summary>
        /// Every action window shown by this dialog, across all plugin switches.
        /// ShowChildrenWindows hides these windows before it shows another plugin's set.
        /// </summary>
        private readonly List<ClientActionWindow> _childWindows = new List<ClientActionWindow>();
        /// <summary>
        /// Unique per dialog instance and passed to PluginWindowManager, so that an existing window
        /// is found or created for this dialog only.
        /// </summary>
        private readonly Guid _formId = Guid.NewGuid();

        public Dictionary<string, string> PluginVariables
        {
            get
            {
                // Built once, from the record set in the constructor. Later reads return the same
                // cached dictionary, and TransactionRecord must already be set when this is first
                // read.
                if (_pluginVariables == null)
                {
                    var transactionDetails = new PluginTransactionDetails
                    {
                        CardholderName = _ackTranRecord.CardHolderName,
                        CardNumber = _ackTranRecord.CardNumber,
                        Channel = _ackTranRecord.ChannelName,
                        Controller = _ackTranRecord.SCPName,
                        GmtTime = _ackTranRecord.GMTTime,
                        Point = _ackTranRecord.SourceName,
                        RecordTime = _ackTranRecord.RecordTime,
                        Site = _ackTranRecord.SITEName,
                        TransactionCodeDescription = _ackTranRecord.TranCodeDescription,
                        TransactionTime = _ackTranRecord.TransTime,
                        TransactionType = _ackTranRecord.TypeDescription
                    };

                    // The plugin manager turns the transaction fields into the name/value pairs
                    // handed to each client-side action in ShowChildrenWindows.
                    _pluginVariables = PluginManager.PluginManager.Instance.ExtractPluginVariables(transactionDetails);
                }

                return _pluginVariables;
            }
        }

        private AlarmAckTransactionRecord TransactionRecord
        {
            get { return _ackTranRecord; }
            set { _ackTranRecord = value; }
        }

        private bool HasNotes
        {
            // Counts the rows bound by the last ReadNotesListFromDatabase. _cmdAddNotes_Click
            // reloads the grid, so a note saved there counts at once; with no notes stored the
            // count is zero.
            get { return _gridResponse.Rows.Count > 0; }
        }

        /// <summary>
        /// Matches the signature of BeginInitializeChildernWindows, so that method can be queued on
        /// the dispatcher with a Plugin argument.
        /// </summary>
        public delegate void AsyncMethod(Plugin plugin);

        public bool AlarmAckUpdated
        {
            // Read by the caller after the dialog closes. It can be true even when the dialog
            // result is Cancel, for example after notes were added and the user then cancelled.
            get { return _alarmAckUpdated; }
        }

        /// <summary>
        /// Designer construction only. Without a record, PluginVariables and the button handlers
        /// have no data to work on.
        /// </summary>
        public MdiAcknowledgeAlarmDialog()
        {
            InitializeComponent();
        }

        [Localizable(false)]
        public MdiAcknowledgeAlarmDialog(AlarmAckTransactionRecord tranRecord, List<Plugin> pluginItems)
            : this()
        {
            // Must come before anything that reads TransactionRecord or PluginVariables.
            TransactionRecord = tranRecord;

            _txtTransactionDescription.Text = tranRecord.TranCodeDescription;

            // Loads the note grid now, so HasNotes is correct before the user presses Acknowledge
            // or Clear.
            ReadNotesListFromDatabase(tranRecord.AlarmAckID);

            // Look up the instruction text from the transaction record's Ack Trigger's alarmAckInstructionID
            // and put it in the control.
            ReadInstFromDatabase(tranRecord.AckTrigger.AlarmAckInstructionID);

            // If this alarm is already acknowledged, then disable the _cmdAcknowledge button.
            if (AlreadyAcknowleged(tranRecord))
            {
                // Only the exact Acknowledged status disables the button; see AlreadyAcknowleged.
                _cmdAcknowledge.Enabled = false;
            }

            // Set to dirty so that permissions can be re-evaluated.
            ((RolePrincipal)Thread.CurrentPrincipal).SetDirty();

            // Raised before the items are added, so no selection event triggers window creation
            // until Load has run.
            _linkedDevicesInitializing = true;
            _comboBoxLinkedDevices.DisplayMember = "Name";
            // Each item must be a Plugin whose Tag holds a boxed bool, because Load and the
            // DrawItem handler cast Tag to bool.
            _comboBoxLinkedDevices.Items.AddRange(pluginItems.ToArray());
        }

        private void MdiAcknowledgeAlarmDialog_Load(object sender, EventArgs e)
        {
            // With no plugins nothing is queued and _linkedDevicesInitializing stays true, so the
            // combo never triggers window creation.
            if (_comboBoxLinkedDevices.Items.Count > 0)
            {
                // Defaults to the first plugin when none has a Tag of true. For example, with Tags
                // false, true, true the loop stops at index 1.
                int selectedItemIndex = 0;
                for (int i = 0; i < _comboBoxLinkedDevices.Items.Count; i++)
                {
                    if ((bool)(_comboBoxLinkedDevices.Items[i] as Plugin).Tag)
                    {
                        selectedItemIndex = i;
                        break;
                    }
                }

                // This raises SelectedIndexChanged, but the handler returns early because
                // _linkedDevicesInitializing is still true.
                _comboBoxLinkedDevices.SelectedIndex = selectedItemIndex;
                var plugin = _comboBoxLinkedDevices.Items[selectedItemIndex] as Plugin;

                //Block dialog until the child Windows have been initialized.
                Cursor = Cursors.WaitCursor;
                // Hiding the control box keeps the user from closing the dialog before the child
                // windows exist; BeginInitializeChildernWindows restores it.
                ControlBox = false;
                // Pumps pending messages so the wait cursor and the hidden control box appear
                // before the window work starts.
                Application.DoEvents();

                //Preload so all wpf childs gets bootstrapped faster (Code Waterfalling)
                Dispatcher.CurrentDispatcher.BeginInvoke(new AsyncMethod(BeginInitializeChildernWindows), plugin);
            }
        }

        private void _comboBoxLinkedDevices_DrawItem(object sender, DrawItemEventArgs e)
        {
            // Index is -1 when no item is being drawn. In that case only the background is skipped
            // and the focus rectangle is still drawn.
            if (e.Index >= 0)
            {
                var comboBox = sender as ComboBox;
                var plugin = comboBox.Items[e.Index] as Plugin;

                e.DrawBackground();
                using (Brush brush = new SolidBrush(e.ForeColor))
                {
                    // A Tag of true marks the same plugins that Load prefers as the default
                    // selection; those are drawn in bold, the others in the normal font.
                    if ((bool)plugin.Tag)
                    {
                        var font = new Font(e.Font, FontStyle.Bold);
                        var icon = PluginManager.PluginManager.Instance.GetIcon(plugin.NameSpaceID);
                        e.Graphics.DrawString((comboBox.Items[e.Index] as Plugin).Name, font, brush, e.Bounds.X, e.Bounds.Y);
                    }
                    else
                    {
                        e.Graphics.DrawString((comboBox.Items[e.Index] as Plugin).Name, e.Font, brush, e.Bounds.X, e.Bounds.Y);
                    }
                }
            }
            e.DrawFocusRectangle();
        }

        /// <summary>
        /// Runs only after initialisation, when the user picks another plugin. It then replaces the
        /// shown action windows with the new plugin's windows.
        /// </summary>
        private void _comboBoxLinkedDevices_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_linkedDevicesInitializing)
            {
                return;
            }

            Cursor = Cursors.WaitCursor;
            // Lets the wait cursor paint before ShowChildrenWindows blocks the UI thread.
            Application.DoEvents();

            var plugin = _comboBoxLinkedDevices.SelectedItem as Plugin;
            ShowChildrenWindows(plugin);

            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Runs on the dispatcher after Load has returned. It does the first window build and then
        /// re-enables selection events, the cursor and the control box, which Load had turned off.
        /// </summary>
        private void BeginInitializeChildernWindows(Plugin plugin)
        {
            ShowChildrenWindows(plugin);

            _linkedDevicesInitializing = false;
            Cursor = Cursors.Default;
            ControlBox = true;
            Application.DoEvents();
        }

        /// <summary>
        /// Hides the current windows, asks the plugin manager for the plugin's acknowledge actions,
        /// and opens or re-shows one window per action. Each window is attached to this form as an
        /// MDI child.
        /// </summary>
        private void ShowChildrenWindows(Plugin plugin)
        {
            // Collapses every window held so far, including windows of other plugins, so only the
            // newly selected plugin's windows stay visible.
            foreach (var child in _childWindows)
            {
                child.Visibility = Visibility.Collapsed;

                // Special cased win forms - close windows that don't don't do close from collapse visibility
                if (child.NamespaceId == 1033 || child.NamespaceId == 1105)
                {
                    child.Close();
                }
            }

            // Lets the collapse and close take effect before the new windows are created.
            Application.DoEvents();

            // Shown as a warning at the end when not empty. The out argument of
            // ExecuteActionClientSide overwrites it, so the text shown comes from the last call
            // that set it.
            var message = string.Empty;
            // The action ids are fetched for each plugin shown, as each plugin's namespace runs
            // its own actions. So message is filled by this call, or by ExecuteActionClientSide.
            _actionIds = PluginManager.PluginManager.Instance.GetAcknowledgeAlarmActionsIds(plugin.NameSpaceID, ref message);

            // Assigned either by ShowExistingWindow or by ShowClientActionWindow; it can be null
            // when neither yields a window.
            ClientActionWindow clientAction;

            if (_actionIds != null && _actionIds.Length > 0)
            {
                // The first action window sits at left 0 and every later one at ChildWidth, all at
                // TopOffset.
                for (var i = 0; i < _actionIds.Length; i++)
                {
                    double top = TopOffset;
                    double left = 0;
                    if (i > 0)
                    {
                        left = ChildWidth;
                    }

                    // A window already held for this action, namespace, node and _formId is
                    // re-shown and returned through clientAction. A new one is created only when
                    // none exists.
                    if (!PluginWindowManager.Instance.ShowExistingWindow(_actionIds[i], plugin.NameSpaceID, plugin.Node_ID, null, null, _formId, out clientAction))
                    {
                        // Picks the first action whose id matches and that targets this plugin's
                        // namespace; its AlarmAcknowledgementActionConfig is passed to both calls
                        // below.
                        var action = PluginManager.PluginManager.Instance.Actions.FirstOrDefault(pluginAction => pluginAction.ActionId == _actionIds[i] && pluginAction.TargetNamespaceIds.Keys.Contains(plugin.NameSpaceID));
                        KeyValuePair<Guid, FrameworkElement>? resultAction = PluginManager.PluginManager.Instance.ExecuteActionClientSide(
                            (short)action.ActionId, 
                            plugin.NameSpaceID, 
                            PluginVariables, 
                            plugin.Configuration, 
                            action.AlarmAcknowledgementActionConfig, 
                            out message);

                        // Records whose parent namespace is the alarm acknowledgement transactions
                        // namespace, Communications records with tran code 3 or 4, and
                        // ValidationError records with tran code 5 to 8 take the first branch.
                        // That branch passes the acknowledgement transactions namespace instead of
                        // the record's own NameSpaceID; all other arguments are the same in both
                        // branches.
                        if (TransactionRecord.ParentNameSpaceId == (int)NameSpaces.AlarmAcknowledgementTransactionsNameSpace || 
                            (TransactionRecord.TransactionTypeID == (int)DBTransactionType.Communications && (TransactionRecord.TranCode == 3 || TransactionRecord.TranCode == 4)) ||
                            (TransactionRecord.TransactionTypeID == (int)DBTransactionType.ValidationError && (TransactionRecord.TranCode == 5 || TransactionRecord.TranCode == 6 || TransactionRecord.TranCode == 7 || TransactionRecord.TranCode == 8)))
                        {
                            clientAction = PluginWindowManager.Instance.ShowClientActionWindow(
                                (short)action.ActionId,
                                plugin.NameSpaceID,
                                plugin.Node_ID,
                                plugin.Configuration,
                                action.AlarmAcknowledgementActionConfig,
                                resultAction,
                                _formId,
                                left,
                                top,
                                (short)NameSpaces.AlarmAcknowledgementTransactionsNameSpace,
                                (short)TransactionRecord.SourceDBID);
                        }
                        else
                        {
                            clientAction = PluginWindowManager.Instance.ShowClientActionWindow(
                                (short)action.ActionId,
                                plugin.NameSpaceID,
                                plugin.Node_ID,
                                plugin.Configuration,
                                action.AlarmAcknowledgementActionConfig,
                                resultAction,
                                _formId,
                                left,
                                top,
                                (short)TransactionRecord.NameSpaceID,
                                (short)TransactionRecord.SourceDBID);
                        }
                    }

                    // Each shown window is made borderless and unlockable and is attached as an
                    // MDI child of this form, which is set as an MDI container in the designer.
                    if (clientAction != null)
                    {
                        clientAction.IsLockButtonVisible = false;
                        clientAction.IsLock = false;
                        clientAction.WindowStyle = System.Windows.WindowStyle.None;

                        // A re-shown window is already in the list, so the check keeps each window
                        // listed once.
                        if (!_childWindows.Contains(clientAction))
                        {
                            _childWindows.Add(clientAction);
                        }

                        MDIHelper.MakeMDI(this, clientAction);
                    }
                }

                // With one or two actions the fixed positions above are kept; with three or more
                // the MDI cascade takes over the layout.
                if (_actionIds.Length > 2)
                {
                    LayoutMdi(MdiLayout.Cascade);
                }
            }

            // Display any errors returned during loading actions.
            if (!string.IsNullOrEmpty(message))
            {
                WindowsMessageBox.Show(message, ResUI.WARNINGCaps, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Read the list of notes from the database
        /// </summary>
        private void ReadNotesListFromDatabase(long alarmAckId)
        {
            // The table takes whatever columns the procedure returns. The grid shows only
            // NoteDateTime, NoteGmtDateTime and NoteData, through the DataPropertyName set on each
            // column.
            var dataTable = new DataTable();
            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                using (var command = new SqlCommand("ID_AlarmAckNoteGetAllNotesForAlarm", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.Add(SqlParamHelper.SetLong(new SqlParameter("@AlarmAck_ID", SqlDbType.BigInt), alarmAckId));
                    conn.Open();
                    using (var dr = command.ExecuteReader())
                    {
                        dataTable.Load(dr);
                    }
                }
            }

            // Set redundant properties in code to make it more readable.
            _gridResponse.AutoGenerateColumns = false;
            // With AutoGenerateColumns off, the extra result columns are not shown.
            _gridResponse.SelectionMode = DataGridViewSelectionMode.FullRowSelect;

            // Clearing the source before assigning the new table makes the grid rebind on every
            // reload, including the reload after a note is added.
            _gridResponse.DataSource = null;
            _gridResponse.DataSource = dataTable;
        }

        /// <summary>
        /// Read the instruction from the database
        /// </summary>
        private void ReadInstFromDatabase(long instructionId)
        {
            // Opens its own connection for one call. It reads only the first row and leaves the
            // text box unchanged when no row comes back.
            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                using (var command = new SqlCommand("ID_AlarmAckInstructionRead", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.Add(SqlParamHelper.SetLong(new SqlParameter("AlarmAckInstruction_ID", SqlDbType.Int), instructionId));
                    conn.Open();
                    using (var reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            _txtInstructions.Text = reader["InstructionData"].ToString();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Creates a new  AlarmAckNote and returns it
        /// </summary>
        private AlarmAckNote CreateNewNote()
        {
            // Returns null when no new id could be obtained.
            AlarmAckNote alarmAckNote = null;

            // -1 is the value the code treats as no id available.
            long lngID = Lookup.FindNextBigIntDatabaseId("AlarmAckNote", "AlarmAckNote_ID");

            if (lngID != -1)
            {
                alarmAckNote = new AlarmAckNote(lngID, TransactionRecord.AlarmAckID);
            }

            return alarmAckNote;
        }

        /// <summary>
        /// Update the Alarm Acknowlegement record with the user and time the alarm
        /// was acknowledged..
        /// </summary>
        private void AcknowledgeAlarm(System.Security.Principal.IPrincipal principal, AlarmAckTransactionRecord transRecord)
        {
            // The acknowledgement time is stored twice, as local time and as UTC.
            transRecord.AckDateTime = DateTime.Now;
            transRecord.AckGMTDateTime = DateTime.Now.ToUniversalTime();
            // Acknowledging resets any clear data, so the record holds only this acknowledgement.
            transRecord.ClearedDateTime = DataConstants.NullDateTime;
            transRecord.ClearedGMTDateTime = DataConstants.NullDateTime;
            // The principal's Identity must be an IDIdentity; its UserId becomes the author.
            transRecord.Author = ((IDIdentity)principal.Identity).UserId;
            transRecord.ClearedAuthor = Guid.Empty;
            transRecord.AckClearedID = AlarmAcknowledgementStatusId.Acknowledged;
            // Persists the record before the flag is set, so AlarmAckUpdated is true only after
            // Update has returned.
            transRecord.Update();

            _alarmAckUpdated = true;
            // Closes the dialog with Cancel; the button handler that led here then sets
            // DialogResult to OK.
            _cmdCancel_Click(this, new EventArgs());
        }

        /// <summary>
        /// Update the Alarm Acknowlegement record with the user and time the alarm
        /// was cleared (only, since it will already contain the record for the ack).
        /// </summary>
        private void ClearAlarm(System.Security.Principal.IPrincipal principal, AlarmAckTransactionRecord transRecord)
        {
            // Only the clear fields are written; the acknowledgement time and author stay as they
            // were.
            transRecord.ClearedDateTime = DateTime.Now;
            transRecord.ClearedGMTDateTime = DateTime.Now.ToUniversalTime();
            transRecord.ClearedAuthor = ((IDIdentity)principal.Identity).UserId;

            // If the alarm hasn't been acknowledged yet, mark it as cleared
            // without being acknowledged.
            if (transRecord.AckClearedID == AlarmAcknowledgementStatusId.Acknowledged)
            {
                // Acknowledged becomes ClearedAndAcknowledged. Any other status becomes Cleared,
                // which ClearAlarmUsingSecurityRights reaches only through the one-step clear,
                // since its other branches require Acknowledged first.
                transRecord.AckClearedID = AlarmAcknowledgementStatusId.ClearedAndAcknowledged;
            }
            else
            {
                transRecord.AckClearedID = AlarmAcknowledgementStatusId.Cleared;
            }
            // Persists the record, then the flag is set and the dialog closes through the same
            // path as AcknowledgeAlarm.
            transRecord.Update();

            _alarmAckUpdated = true;
            _cmdCancel_Click(this, new EventArgs());
        }

        /// <summary>
        /// Using the security rights of the user of the calling principal and the users associated
        /// with the transaction's priority determine when the alarm should be acknowledged.
        /// </summary>
        /// <param name="curPrincipal">The principal who is performing the action.</param>
        /// <param name="transRecord">The alarm acknowledgement transaction record.</param>
        /// <returns>Result indicating whether the alarm was acknowledged.</returns>
        private bool AcknowledgeAlarmUsingSecurityRights(RolePrincipal curPrincipal, AlarmAckTransactionRecord transRecord)
        {
            // Used only when the priority requires the user name and password again.
            var authUserForm = new AuthenticateUser();
            bool fAlarmAcknowledged = false;
            // The one-step rule is checked first and skips the notes requirement. The
            // non-short-circuit & evaluates both operands, but the result is the same as &&.
            if (curPrincipal.IsInRole(RoleName.OneStepAck) & transRecord.AckPriority.AllowOneStepAcknowledge)
            {
                AcknowledgeAlarm(curPrincipal, transRecord);
                fAlarmAcknowledged = true;
            }
            else if (transRecord.AckPriority.RequiresNotes & !HasNotes)
            {
                // Nothing is written, so false is returned and the dialog stays open.
                WindowsMessageBox.Show(this, ResConstants.AlarmAckMessageRequiresNotes, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else if (transRecord.AckPriority.RequiresUserAndPassToAcknowledge)
            {
                // Check if current user is the same as the user who trying to acknowledge an alarm
                if (((IDIdentity)Thread.CurrentPrincipal.Identity).UserId == ((IDIdentity)curPrincipal.Identity).UserId)
                {
                    // Prompt to ask user for credentials
                    authUserForm.FormCaption = ResConstants.RequiresUserAndPassword;
                    // The prompt is prefilled with the name from the application settings; the
                    // user principal it returns is the one recorded as author.
                    authUserForm.UserName = AppContext.One.Settings.Username;
                    var modelResult = authUserForm.ShowDialog(this);
                    if (modelResult == DialogResult.OK)
                    {
                        // If the user is allowed to acknowledge, do so and close.
                        if (authUserForm.UserPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                        {
                            // Only a user who authenticated in this prompt and has the role is
                            // recorded; cancelling the prompt returns false without a message.
                            AcknowledgeAlarm(authUserForm.UserPrincipal, transRecord);
                            fAlarmAcknowledged = true;
                        }
                        else
                        {
                            WindowsMessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }
                }
                else if (Thread.CurrentPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                {
                    // Acknowledge alarm using Current User credentials
                    AcknowledgeAlarm(Thread.CurrentPrincipal, transRecord);
                    // The principal passed in differs from the thread principal, which means it
                    // came from the credential prompt in _cmdAcknowledge_Click and is already
                    // authenticated. For example, if user B signs in there and the thread
                    // principal lacks the role, this branch is skipped and B is recorded below.
                    fAlarmAcknowledged = true;
                }
                else
                {
                    // acknowledge alarm using the user who is trying to acknowledge
                    AcknowledgeAlarm(curPrincipal, transRecord);
                    fAlarmAcknowledged = true;
                }
            }
            else if (Thread.CurrentPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
            {
                // Without a credential requirement, the logged-in user is recorded whenever that
                // user has the role.
                AcknowledgeAlarm(Thread.CurrentPrincipal, transRecord);
                fAlarmAcknowledged = true;
            }
            else
            {
                // Otherwise the principal that passed the role check in _cmdAcknowledge_Click is
                // recorded.
                AcknowledgeAlarm(curPrincipal, transRecord);
                fAlarmAcknowledged = true;
            }

            return fAlarmAcknowledged;
        }

        /// <summary>
        /// Using the security rights of the user of the calling principal and the users associated
        /// with the transaction's priority determine when the alarm should be cleared.
        /// </summary>
        /// <param name="curPrincipal">The principal who is performing the action.</param>
        /// <param name="transRecord">The alarm acknowledgement transaction record.</param>
        /// <returns>Result indicating whether the alarm was cleared.</returns>
        private bool ClearAlarmUsingSecurityRights(RolePrincipal curPrincipal, AlarmAckTransactionRecord transRecord)
        {
            // Used only when the priority requires the user name and password again.
            var authUserForm = new AuthenticateUser();
            bool fisAlarmCleared = false;
            // A one-step clear works from any status, so an alarm that was never acknowledged can
            // be cleared here.
            if (curPrincipal.IsInRole(RoleName.OneStepClear) & transRecord.AckPriority.AllowOneStepClear)
            {
                ClearAlarm(curPrincipal, transRecord);
                fisAlarmCleared = true;
            }
            else if (transRecord.AckClearedID != AlarmAcknowledgementStatusId.Acknowledged)
            {
                // Any status other than Acknowledged stops the clear, including records already
                // cleared.
                WindowsMessageBox.Show(this, ResConstants.MustAcknowledgeFirst, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else if (transRecord.AckPriority.RequiresNotes & !HasNotes)
            {
                WindowsMessageBox.Show(this, ResConstants.AlarmAckMessageRequiresNotes, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else if (transRecord.AckPriority.RequiresUserAndPassToClear)
            {
                // Check if current user is the same as the user who clearing the alarm
                if (((IDIdentity)Thread.CurrentPrincipal.Identity).UserId == ((IDIdentity)curPrincipal.Identity).UserId)
                {
                    authUserForm.FormCaption = ResConstants.RequiresUserAndPassword;
                    authUserForm.UserName = AppContext.One.Settings.Username;
                    var modelResult = authUserForm.ShowDialog(this);
                    if (modelResult == DialogResult.OK)
                    {
                        // If the user is allowed to acknowledge, do so and close.
                        if (authUserForm.UserPrincipal.IsInRole(RoleName.AllowedToClearAlarmAcknowledgements))
                        {
                            // Only a user who authenticated in this prompt and has the clear role
                            // is recorded; cancelling the prompt returns false.
                            ClearAlarm(authUserForm.UserPrincipal, transRecord);
                            fisAlarmCleared = true;
                        }
                        else
                        {
                            WindowsMessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }
                }
                else
                {
                    // The clear is recorded under the user who authenticated for it.
                    ClearAlarm(curPrincipal, transRecord);
                    fisAlarmCleared = true;
                }
            }
            else
            {
                // Without a credential requirement, the principal that passed the role check in
                // _cmdClearAlarm_Click is recorded.
                ClearAlarm(curPrincipal, transRecord);
                fisAlarmCleared = true;
            }

            return fisAlarmCleared;
        }

        /// <summary>
        /// Check whether the AckClearedID is acknowledged.
        /// </summary>
        /// <param name="ackRecord">The AlarmAcknowledgementTransactionRecord that contains the AckClearedID value.</param>
        private static bool AlreadyAcknowleged(AlarmAckTransactionRecord ackRecord)
        {
            // Only the exact Acknowledged status counts; any other status, ClearedAndAcknowledged
            // included, returns false.
            var isAlreadyAcknowleged = ackRecord.AckClearedID == AlarmAcknowledgementStatusId.Acknowledged;
            return isAlreadyAcknowleged;
        }

        private void _cmdAddNotes_Click(object sender, EventArgs e)
        {
            // The note's ids are taken from the record, and its source and transaction type from
            // the record's ack trigger.
            var alarmAckNote = CreateNewNote();
            alarmAckNote.AlarmAckId = TransactionRecord.AlarmAckID;
            alarmAckNote.SourceType = TransactionRecord.AckTrigger.SourceType;
            alarmAckNote.TransactionType = TransactionRecord.AckTrigger.TransactionType;

            using (var dialog = new AddNotesToAlarm(alarmAckNote))
            {
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    // Marks the alarm as updated only when the notes dialog returns OK.
                    _alarmAckUpdated = true;
                }
            }

            // The grid is reloaded whatever the dialog returned, so HasNotes reflects the
            // database.
            ReadNotesListFromDatabase(TransactionRecord.AlarmAckID);
        }

        [Localizable(false)]
        private void _cmdAcknowledge_Click(object sender, EventArgs e)
        {
            try
            {
                // The thread principal must be a RolePrincipal for this cast and for the role
                // checks below.
                var currentUser = (RolePrincipal)Thread.CurrentPrincipal;
                var authUserForm = new AuthenticateUser();
                var isAlarmAcknowledged = false;

                // Check if current user has access to acknowledge alarms
                if (currentUser.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                {
                    // Having the role only lets the user into the priority rules;
                    // AcknowledgeAlarmUsingSecurityRights can still refuse and return false.
                    isAlarmAcknowledged = AcknowledgeAlarmUsingSecurityRights(currentUser, _ackTranRecord);
                }
                else
                {
                    // Prompt the user for credentials until they get into the app or cancel.
                    authUserForm.FormCaption = ResConstants.EnterCredentials;
                    // The prompt is shown once; cancelling it leaves isAlarmAcknowledged false and
                    // the dialog open.
                    var modelResult = authUserForm.ShowDialog(this);
                    if (modelResult == DialogResult.OK)
                    {
                        // If the user is allowed to acknowledge, do so and close.
                        if (authUserForm.UserPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
                        {
                            isAlarmAcknowledged = AcknowledgeAlarmUsingSecurityRights(authUserForm.UserPrincipal, _ackTranRecord);
                        }
                        else
                        {
                            WindowsMessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }
                }

                // AcknowledgeAlarm has already set Cancel and closed the dialog; this assignment
                // replaces that result with OK.
                if (isAlarmAcknowledged)
                {
                    // The security authentication and alarm ack/cleared recording have been completed.
                    // Close this form and return OK.
                    DialogResult = DialogResult.OK;
                }
            }
            catch (Exception exception)
            {
                // Any failure, including one from the database update, is traced and reported, and
                // the dialog stays open.
                exception.WriteToTrace();
                WindowsMessageBox.Show("Description: " + exception.Message, "Source: " + exception.Source, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        [Localizable(false)]
        private void _cmdClearAlarm_Click(object sender, EventArgs e)
        {
            try
            {
                // Follows the same flow as _cmdAcknowledge_Click, with the role and rule checks
                // for clearing.
                var currentUser = (RolePrincipal)Thread.CurrentPrincipal;
                var authUserForm = new AuthenticateUser();
                var isAlarmCleared = false;

                // Check if current user has access to clear alarm acknowledgements
                if (currentUser.IsInRole(RoleName.AllowedToClearAlarmAcknowledgements))
                {
                    // Having the role only lets the user into the priority rules;
                    // ClearAlarmUsingSecurityRights can still refuse and return false.
                    isAlarmCleared = ClearAlarmUsingSecurityRights(currentUser, _ackTranRecord);
                }
                else
                {
                    // Prompt the user for credentials until they get into the app or cancel.
                    authUserForm.FormCaption = ResConstants.EnterCredentials;
                    var modelResult = authUserForm.ShowDialog(this);
                    if (modelResult == DialogResult.OK)
                    {
                        // If the user is allowed to clear acknowledgement, do so and close.
                        if (authUserForm.UserPrincipal.IsInRole(RoleName.AllowedToClearAlarmAcknowledgements))
                        {
                            isAlarmCleared = ClearAlarmUsingSecurityRights(authUserForm.UserPrincipal, _ackTranRecord);
                        }
                        else
                        {
                            WindowsMessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }
                }

                // ClearAlarm has already set Cancel and closed the dialog; this assignment
                // replaces that result with OK.
                if (isAlarmCleared)
                {
                    // The security authentication and alarm ack/cleared recording have been completed.
                    // Close this form and return OK.
                    DialogResult = DialogResult.OK;
                }
            }
            catch (Exception exception)
            {
                // Any failure, including one from the database update, is traced and reported, and
                // the dialog stays open.
                exception.WriteToTrace();
                WindowsMessageBox.Show("Description: " + exception.Message, "Source: " + exception.Source, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Also called by AcknowledgeAlarm and ClearAlarm to close the dialog after a successful
        /// update.
        /// </summary>
        private void _cmdCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
