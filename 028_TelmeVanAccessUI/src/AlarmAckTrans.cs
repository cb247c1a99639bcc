/*
 * Shows the alarm acknowledgement list in a grid, keeps it current, sounds the most urgent
 * unacknowledged alarm and opens the acknowledgement dialog for a chosen row. Reload requests from
 * form load, alarm-ack update events, filter changes, closed dialogs and the sound timer go
 * through ReadTransaction, which queues at most one pending request for a background thread. That
 * thread reads the stored procedure, drops rows the user may not manage and hands the table to the
 * UI thread, which replaces or merges it into the grid. Two timers share this state: one flashes a
 * shared blink style, the other replays the sound using _lastSoundAck_Id and _nIntervalCount.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Linq;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Media;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Threading;
using System.Web.Security;
using System.Windows.Forms;
using System.Xml.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Eventing;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Services;
using TelmeVan.Common;
using TelmeVan.Common.DataContracts;
using TelmeVan.Common.FileDownload;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Media;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Objects;
using TelmeVan.Premisys;
using TelmeVan.WcfClient;


namespace TelmeVan.AccessUI
{
    using Plugin = TelmeVan.AccessUI.Objects.Plugin;

    /// <summary>
    /// This class describes the Alarm Ack transaction display
    /// </summary>
    [Serializable]
    public partial class AlarmAckTrans : TransactionDialogBase
    {
        /// <summary>
        /// Indicates whether the player is unavailable for playing the audio.
        /// This property is used to notify other components of unavailability of media player, by which they can do suitable action.
        /// </summary>
        public bool IsMediaPlayerAvailable
        {
            get
            {
                // False only when the constructor could not create the Windows Media Player COM
                // object; nothing sets it back to true, so the form then skips its load work and
                // the repeat-sound timer does nothing.
                return _isMediaPlayerAvailable;
            }
        }

        //Variables added for Bug#28246 - starts
        private bool _deviceVisible = true;
        /// <summary>
        /// Columns that start visible; LoadColumnValuesFromPersistedStore passes each flag as the
        /// fallback when no stored value exists, then writes the loaded value back through the
        /// matching property.
        /// </summary>
        private bool _bPriorityVisible = true;
        private bool _bAcknowledgedBy = true;
        private bool _bAcknowledgedDate = true;
        private bool _bAcknowledgedGMTTime = true;
        
        // Columns visibility status
        private bool _bColumnRecordTimeVisible = false;
        /// <summary>
        /// Columns that start hidden; like the fields above, these values only act as fallbacks
        /// until the persisted values are loaded after the grid is bound.
        /// </summary>
        private bool _bColumnCardNumberVisible = false;
        private bool _bColumnCardHolderVisible = false;
        private bool _bColumnSiteVisible = false;
        private bool _bColumnChannelVisible = false;
        private bool _bColumnPanelVisible = false;
        private bool _bColumnTypeVisible = false;
        private bool _bColumnActionVisible = false;
        private bool _bColumnDateVisible = false;
        private bool _bColumnGMTTimeVisible = false;
        private bool _bColumnPointVisible = false;
        private bool _bColumnFloorNumberVisible = false;
        private bool _bColumnFloorNameVisible = false;
        //Variables added for Bug#28246 - ends

        private const string STATEKEY = "AlarmAckTransactions";

        /// <summary>
        /// Holds the acknowledgement dialog while it is shown modally from a double-click and is
        /// null otherwise; while it is set, a grid refresh does not pull the window to the front.
        /// </summary>
        private Form _acknowledgeDialogOpen;
        /// <summary>
        /// Tick counter for the repeat-sound timer: at 0 the timer replays the sound, and it only
        /// counts up while the player is not playing, wrapping back to 0 after passing
        /// _soundRefreshIntervalCount.
        /// </summary>
        private int _nIntervalCount;
        /// <summary>
        /// Data context used only to read the trigger and priority sound file tables when
        /// GetSoundFile builds its maps.
        /// </summary>
        private PremisysDataContext _dbPremisys;
        /// <summary>
        /// Loop flag for the background reader; FormClosed clears it, and the loop ends at its next
        /// check, at most about a second later.
        /// </summary>
        private bool _processTransactions;
        /// <summary>
        /// Created on the first ReadTransaction call and set back to null when the reader loop
        /// exits through an exception, so the next call starts a new thread.
        /// </summary>
        private Thread _readTransactionThread;
        /// <summary>
        /// Caches of sound file names by priority level and by trigger, built on first use; they
        /// are never rebuilt for the life of the form, so database changes only show in a newly
        /// opened window.
        /// </summary>
        private Dictionary<int, string> _mapAlarmPriorityToSoundFile;
        private Dictionary<int, string> _mapAlarmTriggerToSoundFile;
        private WMPLib.WindowsMediaPlayer _windowsMediaPlayer;
        private IDMultiMedia _idMedia;
        /// <summary>
        /// Sort applied to the loaded table's default view; fixed once in the constructor from a
        /// configuration switch.
        /// </summary>
        private readonly string _sortString;
        private bool _isMediaPlayerAvailable = true;
        /// <summary>
        /// Number of repeat-sound ticks to wait between replays; the constructor replaces this
        /// default with the clamped configured value.
        /// </summary>
        private int _soundRefreshIntervalCount = 10;

        /// <summary>
        /// gets or sets the column priority
        /// </summary>
        public bool ColumnPriority
        {
            // Every column property in this group follows one pattern: the getter returns the
            // stored flag, and the setter stores the flag and at once applies it through
            // SetColumnVisibility to the grid column named after the given data column.
            get { return _bPriorityVisible; }
            set { 
                _bPriorityVisible = value;
                SetColumnVisibility("AlarmAckPriorityLevelName", _bPriorityVisible);
            }
        }
        /// <summary>
        /// gets or sets the column acknowledged by
        /// </summary>
        /// <returns></returns>
        public bool ColumnAcknowledgedBy
        {
            get { return _bAcknowledgedBy; }
            set { 
                _bAcknowledgedBy = value;
                SetColumnVisibility("AcknowledgedBy", _bAcknowledgedBy);
            }
        }
        /// <summary>
        /// gets or sets the column acknowledged date
        /// </summary>
        public bool ColumnAcknowledgedDate
        {
            get { return _bAcknowledgedDate; }
            set { 
                _bAcknowledgedDate = value;
                SetColumnVisibility("AckDateTime", _bAcknowledgedDate);
            }
        }
        /// <summary>
        /// gets or sets the column acknowledged GMT time
        /// </summary>
        public bool ColumnAcknowledgedGMTTime
        {
            get { return _bAcknowledgedGMTTime; }
            set { 
                _bAcknowledgedGMTTime = value;
                SetColumnVisibility("AckGMTDateTime", _bAcknowledgedGMTTime);
            }
        }
        /// <summary>
        /// gets or sets the column record time
        /// </summary>
        public bool ColumnRecordTime
        {
            get { return _bColumnRecordTimeVisible; }
            set
            {
                _bColumnRecordTimeVisible = value;
                SetColumnVisibility("Record_Time", _bColumnRecordTimeVisible);
            }
        }
        /// <summary>
        /// gets or sets the column card number
        /// </summary>
        public bool ColumnCardNumber
        {
            get { return _bColumnCardNumberVisible; }
            set
            {
                _bColumnCardNumberVisible = value;
                SetColumnVisibility("Card_Number", _bColumnCardNumberVisible);
            }
        }
        /// <summary>
        /// gets or sets the column card holder
        /// </summary>
        public bool ColumnCardHolder
        {
            get { return _bColumnCardHolderVisible; }
            set
            {
                _bColumnCardHolderVisible = value;
                SetColumnVisibility("CardHolder_Name", _bColumnCardHolderVisible);
            }
        }
        /// <summary>
        /// gets or sets the column site
        /// </summary>
        public bool ColumnSite
        {
            get { return _bColumnSiteVisible; }
            set
            {
                _bColumnSiteVisible = value;
                SetColumnVisibility("SITE_Name", _bColumnSiteVisible);
            }
        }
        /// <summary>
        /// gets or sets the column channel
        /// </summary>
        public bool ColumnChannel
        {
            get { return _bColumnChannelVisible; }
            set
            {
                _bColumnChannelVisible = value;
                SetColumnVisibility("Channel_Name", _bColumnChannelVisible);
            }
        }
        /// <summary>
        /// gets or sets the column panel
        /// </summary>
        public override bool ColumnPanel
        {
            // The override properties replace the base dialog's versions, so base code that reads
            // or sets them works on these flags, while the base getters still supply the fallback
            // defaults when persisted values are loaded.
            get { return _bColumnPanelVisible; }
            set
            {
                _bColumnPanelVisible = value;
                SetColumnVisibility("SCP_Name", _bColumnPanelVisible);
            }
        }

        /// <summary>
        /// gets or sets the column date
        /// </summary>
        public override bool ColumnDate
        {
            get { return _bColumnDateVisible; }
            set
            {
                _bColumnDateVisible = value;
                SetColumnVisibility("Trans_Time", _bColumnDateVisible);
            }
        }
        /// <summary>
        /// gets or sets the column GMT time
        /// </summary>
        public override bool ColumnGMTTime
        {
            get { return _bColumnGMTTimeVisible; }
            set
            {
                _bColumnGMTTimeVisible = value;
                SetColumnVisibility("GMT_Time", _bColumnGMTTimeVisible);
            }
        }
        /// <summary>
        /// gets or sets the column point
        /// </summary>
        public override bool ColumnPoint
        {
            get { return _bColumnPointVisible; }
            set
            {
                _bColumnPointVisible = value;
                SetColumnVisibility("Source_Name", _bColumnPointVisible);
            }
        }

        /// <summary>
        /// gets or sets the column floor number
        /// </summary>
        public bool FloorNumber
        {
            // FloorNumber and FloorName lack the Column prefix but behave exactly like the other
            // column properties.
            get { return _bColumnFloorNumberVisible; }
            set
            {
                _bColumnFloorNumberVisible = value;
                SetColumnVisibility("FloorNumber", _bColumnFloorNumberVisible);
            }
        }
        /// <summary>
        /// gets or sets the column floor name
        /// </summary>
        public bool FloorName
        {
            get { return _bColumnFloorNameVisible; }
            set
            {
                _bColumnFloorNameVisible = value;
                SetColumnVisibility("FloorName", _bColumnFloorNameVisible);
            }
        }
        /// <summary>
        /// gets or sets the column type
        /// </summary>
        public bool ColumnType
        {
            get { return _bColumnTypeVisible; }
            set
            {
                _bColumnTypeVisible = value;
                SetColumnVisibility("TypeDescription", _bColumnTypeVisible);
            }
        }

        /// <summary>
        /// gets or sets the column action
        /// </summary>
        public override bool ColumnAction
        {
            get { return _bColumnActionVisible; }
            set
            {
                _bColumnActionVisible = value;
                SetColumnVisibility("TranCodeDescription", _bColumnActionVisible);
            }
        }
        //Properties added for Bug#28246 - ends
        /// <summary>
        /// gets or sets the column device
        /// </summary>
        public bool ColumnDevice
        {
            // The plugin combo column at index 0 is also shown or hidden from this flag by
            // ProcessTransactionOnWindowThread after each refresh.
            get { return _deviceVisible; }
            set
            {
                _deviceVisible = value;
                SetColumnVisibility("AlarmAckDevice", _deviceVisible);
            }
        }

        // SC 457470 & SC 460795,460801,460807
        private long _lastSoundAck_Id = -1;

        /// <summary>
        /// Guards _transactionsToProcess, which the UI thread, event callbacks and the background
        /// reader all touch.
        /// </summary>
        private object _criticalSection = new object();
        /// <summary>
        /// Pending reload requests. The queue never holds more than one entry, because
        /// ReadTransaction only enqueues into an empty queue and the reader empties it before each
        /// reload, so a burst of requests collapses into one database read.
        /// </summary>
        private Queue<SCPReplyTransaction> _transactionsToProcess = new Queue<SCPReplyTransaction>();

        /// <summary>
        /// Holds the one shared blink style. Every unacknowledged row points at the same instance,
        /// so the blink timer changes all of them by editing that single object.
        /// </summary>
        private Dictionary<string, DataGridViewCellStyle> _mapStyleKeyToStyle = 
            new Dictionary<string, DataGridViewCellStyle>();
        /// <summary>
        /// Normal colours for rows that are acknowledged or have no AckCleared_ID; the blink
        /// timer's off phase uses the same system colours.
        /// </summary>
        private DataGridViewCellStyle _defaultCellStyle = new DataGridViewCellStyle { ForeColor = SystemColors.ControlText, BackColor = SystemColors.Window, SelectionForeColor = SystemColors.HighlightText, SelectionBackColor = SystemColors.Highlight };

        [Localizable(false)]
        public AlarmAckTrans()
        {
            // InitializeComponent must run first because SetupSoundPlayerProperties below sets the
            // interval of a timer that it creates.
            InitializeComponent();
            try
            {
                // Creating the COM player throws COMException when the feature is not installed;
                // the form is still constructed but stays inert, since Load and the repeat-sound
                // timer both check _isMediaPlayerAvailable.
                _windowsMediaPlayer = new WMPLib.WindowsMediaPlayerClass();
            }
            catch (COMException)
            {
                _isMediaPlayerAvailable = false;
                MessageBox.Show(ResUI.MissingFeatureAlarmAck, ResUI.MissingFeatureHeader, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            _idMedia = new IDMultiMedia();
            IDMultiMedia.Play(string.Empty);
     
            // The data context and the sound timing are ready before any tick of the repeat-sound
            // timer, which InitializeComponent already enables.
            _dbPremisys = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);
            SetupSoundPlayerProperties();
            _dataGridViewTransactions.DefaultCellStyle = _defaultCellStyle;
            // The help file path is the application folder, then the current UI culture name, then
            // the help file, so each UI language uses its own copy of the help.
            _helpProvider.HelpNamespace = string.Format("{0}\\{1}\\{2}", Application.StartupPath,
                                                        Thread.CurrentThread.CurrentUICulture.Name, "EvroTec.chm");
            // SC BACS-3519, BACS-3461 | Set minimum sort criteria such that each row is ordered uniquely in descending 
            // order by AlarmAck_ID and if Priority_ID of alarms in Alarm Acknowledgement window are same.
            if (ConfigValue.ReadValue("LoadAlarmsLegacyMode", "0") == "1")
            {
                // With the legacy switch set to 1, rows of equal Priority_ID are ordered oldest
                // AlarmAck_ID first; any other value puts the newest first. Example: ids 5 and 9,
                // both at priority 1, sort 5 then 9 in legacy mode and 9 then 5 otherwise.
                _sortString = string.Format("{0} ASC, {1} ASC", "Priority_ID", "AlarmAck_ID");
            }
            else
            {
                _sortString = string.Format("{0} ASC, {1} DESC", "Priority_ID", "AlarmAck_ID");
            }
            // BACS-3744, BACS-3519 | SC 590558 , SC 587598 | End
        }

        /// <summary>
        /// After alarm is notified to user or dialog box is opened, the flag for alarm notification to user is marked true.
        /// This marking is done only if user notification of alarm is done once for a particular alarm and 
        /// the state of a particular alarm still remains 'Not Acknowledged'.
        /// This avoids re-notification of unacknowledged alarms.
        /// </summary>
        [Localizable(false)]
        public void MarkAsNotified()
        {
            try
            {
                // Locks on the form itself, the same lock UnAcknowledgeAlarmCount takes, so the
                // flags are not changed while that count runs.
                lock (this)
                {
                    // Assumes the grid is bound to a DataTable; before the first refresh the data
                    // source is null, and the resulting exception is traced and shown in a message
                    // box.
                    DataTable formDataTable = (DataTable)FlexGrid.DataSource;
                    foreach (DataRow dataRow in formDataTable.Rows)
                    {
                        // Every row is marked, acknowledged or not. UnAcknowledgeAlarmCount only
                        // counts unmarked rows as needing attention, so no window raising happens
                        // again until a row without the mark arrives.
                        dataRow["UserHasBeenNotified"] = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                MessageBox.Show("Description: " + ex.Message, "Source: " + ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Picks the unacknowledged row (null AckDateTime) with the lowest Priority_ID, breaking
        /// ties by the lowest AlarmAck_ID, and returns its id together with that row's priority and
        /// trigger; with no such row all three stay -1. Example: rows (id 7, priority 1), (id 10,
        /// priority 2) and (id 4, priority 1, acknowledged) give id 7, because id 4 has an
        /// AckDateTime and is skipped.
        /// </summary>
        private static long HighestPriorityAlarmAckId(DataTable alarmsTable, out int priorityId, out int triggerId)
        {
            long highestPriorityId = -1;
            priorityId = -1;
            triggerId = -1;

            var alarmToPriority = new Dictionary<long, int>();
            var alarmToTrigger = new Dictionary<long, int>();

            int priorityIdIndex = alarmsTable.Columns.IndexOf("Priority_ID");
            int triggerIdIndex = alarmsTable.Columns.IndexOf("AlarmAckTrigger_ID");
            int ackDateTimeIndex = alarmsTable.Columns.IndexOf("AckDateTime");
            bool isFound = false;

            if (alarmsTable.Rows.Count > 0)
            {
                for (int i = 0; i < alarmsTable.Rows.Count; i++)
                {
                    DataRow row = alarmsTable.Rows[i];
                    // SC BACS-3519 | Sound content added for Alarm Acknowledgement
                    if (row.IsNull(ackDateTimeIndex))
                    {
                        // Get alarm with unacknowledged highest priority
                        alarmToPriority.Add(Convert.ToInt64(row["AlarmAck_ID"]), Convert.ToInt32(row[priorityIdIndex]));
                        // Both maps are keyed by AlarmAck_ID, so a repeated id would make Add
                        // throw; the tables passed in carry AlarmAck_ID as their primary key.
                        alarmToTrigger.Add(Convert.ToInt64(row["AlarmAck_ID"]), Convert.ToInt32(row[triggerIdIndex]));
                        if (!isFound)
                        {
                            isFound = true;
                        }
                    }
                    // SC BACS-3519 | Sound content added for Alarm Acknowledgement
                }

                if (isFound)
                {
                    // OrderBy on the priority value followed by ThenBy on the id means a smaller
                    // Priority_ID counts as more urgent; this tie-break does not follow
                    // _sortString.
                    highestPriorityId = alarmToPriority.OrderBy(alarm => alarm.Value).ThenBy(alarm => alarm.Key).First().Key;
                    priorityId = alarmToPriority[highestPriorityId];
                    triggerId = alarmToTrigger[highestPriorityId];
                }
            }
            return highestPriorityId;
        }

        /// <summary>
        /// Finds the configured sound for an alarm: a trigger with a non-empty sound file wins,
        /// otherwise the priority level's file is used, otherwise null is returned. Example:
        /// trigger 4 with no file and priority 2 mapped to a file gives the priority file; on null
        /// the caller plays the system exclamation.
        /// </summary>
        private string GetSoundFile(int triggerId, int priorityId)
        {
            string soundFile = null;

            // Build collection for AckTrigger_ID to wav file in database if not already built
            if (_mapAlarmTriggerToSoundFile == null)
            {
                // Refresh with OverwriteCurrentValues makes the data context reload rows it may
                // already track instead of returning cached entities, so the map reflects the
                // database at the moment it is built.
                _dbPremisys.Refresh(RefreshMode.OverwriteCurrentValues, _dbPremisys.AlarmAckTriggers);
                _mapAlarmTriggerToSoundFile = _dbPremisys.AlarmAckTriggers
                        .Where(trigger => trigger.SoundFile != null)
                        .Where(trigger => trigger.SoundFile != string.Empty)
                        .ToDictionary(t => t.AlarmAckTrigger_ID, t => t.SoundFile);
            }

            // Get sound file for trigger or priority
            //the map contains triggerId if there is a sound file associated with that trigger
            if (_mapAlarmTriggerToSoundFile.ContainsKey(triggerId))
            {
                soundFile = _mapAlarmTriggerToSoundFile[triggerId];
            }
            else
            {
                // Build collection for AckPriority_ID to wav file in database if not already built
                if (_mapAlarmPriorityToSoundFile == null)
                {
                    // The priority map is built only the first time a trigger lookup misses, then
                    // reused for every later miss.
                    _dbPremisys.Refresh(RefreshMode.OverwriteCurrentValues, _dbPremisys.AlarmAckPriorityLevels);
                    _mapAlarmPriorityToSoundFile = _dbPremisys.AlarmAckPriorityLevels
                            .Where(priority => priority.SoundFile != null)
                            .Where(priority => priority.SoundFile != string.Empty)
                            .ToDictionary(p => p.PriorityLevel_ID.Value, p => p.SoundFile);
                }

                //the map contains this value of priorityId if there's a sound file associated with that completed priority
                //set as the default sound file
                if (null != _mapAlarmPriorityToSoundFile)
                {
                    if (_mapAlarmPriorityToSoundFile.ContainsKey(priorityId))
                    {
                        soundFile = _mapAlarmPriorityToSoundFile[priorityId];
                    }
                }
            }
            return soundFile;
        }

        /// <summary>
        /// Stops any current playback first so a new alarm sound never overlaps the previous one,
        /// then plays the configured file or the system exclamation, and records alarmId so the
        /// repeat timer and the grid refresh can tell whether this alarm has already been sounded.
        /// </summary>
        private void PlaySoundForAlarmAck(long alarmId, int triggerId, int priorityId)
        {
            // Play stop to kill any audio that is currently playing
            var windowsMediaPlayer = _windowsMediaPlayer as WMPLib.WindowsMediaPlayerClass;
            windowsMediaPlayer.controls.stop();

            // Find wav file and play
            string soundFile = GetSoundFile(triggerId, priorityId);
            if (!string.IsNullOrWhiteSpace(soundFile))
            {
                PlaySound(soundFile); 
            }
            else
            {
                SystemSounds.Exclamation.Play();
            }

            // Keep track of last alarm that triggered sound
            _lastSoundAck_Id = alarmId;
        }

        private void PlaySound(string soundFileName)
        {
            // The local path is SoundFilesPath with the file name appended by plain concatenation,
            // so the setting must end with a directory separator. If the download leaves no file
            // at that path, the system exclamation plays instead.
            string localFileName = AppContext.One.Settings.SoundFilesPath + soundFileName;

            // Download file if necessary
            DownloadSoundFile(soundFileName, localFileName);

            // Play the downloaded audio
            if (File.Exists(localFileName))
            {
                var windoesMediaPlayer = _windowsMediaPlayer as WMPLib.WindowsMediaPlayerClass;
                windoesMediaPlayer.URL = localFileName;
                windoesMediaPlayer.controls.play();
            }
            else
            {
                SystemSounds.Exclamation.Play();
            }
        }

        /// <summary>
        /// Fetches the sound file only when no local copy exists, so a file already downloaded is
        /// reused even if the server copy changes under the same name. A failed download is passed
        /// to the application exception handler and rethrown, and the cache client is closed either
        /// way.
        /// </summary>
        private static void DownloadSoundFile(string soundFileName, string sLocalFile)
        {
            var wcfClient = new WcfCache();
            try
            {
                if (!File.Exists(sLocalFile))
                {
                    var downLoadInfo = new DownloadFileInfo(soundFileName, sLocalFile);
                    FileDownloader.Download(downLoadInfo, IDFileType.eSound, wcfClient);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }
            finally
            {
                wcfClient.Close();
            }
        }
        /// <summary>
        /// routine to play the sounds
        /// </summary>
        [Localizable(false)]
        private void PlayHighPrioritySound()
        {
            // Called by the repeat-sound timer when its counter reaches 0. It finds the most
            // urgent unacknowledged alarm and either replays its sound or, when it differs from
            // the last alarm sounded, requests a grid refresh whose processing plays it.
            // Exceptions are only traced, so a failed read or download does not stop the timer.
            try
            {
                // make sure the flex grid has a row in it (need to read from it below).
                if (FlexGrid.Rows.Count >= 1)
                {
                    // The database is read again here, on the UI thread, so the sound decision
                    // uses current data even when the grid has not refreshed yet.
                    DataTable dtUnclearedAlarmAck = LoadUnClearedAlarmAcknowledgements();

                    int priorityId, triggerId;
                    long highestPriorityAlarmAckId = HighestPriorityAlarmAckId(dtUnclearedAlarmAck, out priorityId, out triggerId);

                    // If there are no uncleared alarms, highestPriorityAlarmAckId will be -1
                    if (highestPriorityAlarmAckId >= 0)
                    {
                        // If this event has not been audibilized yet, re-read the transactions, which plays it.
                        // Otherwise the audio is replayed every SoundRepeatInterval.
                        // _lastSoundAck_Id will get set upon the playing of the audio the first time.
                        if (_lastSoundAck_Id != highestPriorityAlarmAckId)
                        {
                            // The refresh is asynchronous: the background reader picks it up
                            // within about a second, and ProcessTransactionOnWindowThread plays
                            // the sound once it sees that the new id differs from
                            // _lastSoundAck_Id.
                            ReadTransaction(null);
                        }
                        else
                        {
                            PlaySoundForAlarmAck(highestPriorityAlarmAckId, triggerId, priorityId);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
            }
        }

        [Localizable(false)]
        private void RenameDataColumns()
        {
            // Runs only when a fresh table is bound as the grid's data source, because binding
            // creates new columns headed with the data column names. Each column gets a localized
            // header and a width from the persisted store, with the given number as the default
            // when nothing is stored.
            FlexGrid.Columns["AlarmAckPriorityLevelName"].HeaderText = ResConstants.AlarmAckColumnPriority;
            FlexGrid.Columns["AlarmAckPriorityLevelName"].Width = LoadColumnWidthFromPersistedStore("AlarmAckPriorityLevelName", ResConstants.AlarmAckColumnPriority, 75);

            FlexGrid.Columns["AckDateTime"].HeaderText = ResConstants.AlarmAckColumnAcknowledgedDate;
            // Format g shows the date with a short time; the GMT and record time columns below use
            // t, the short time alone, so their dates are not shown.
            FlexGrid.Columns["AckDateTime"].DefaultCellStyle.Format = "g";
            FlexGrid.Columns["AckDateTime"].Width = LoadColumnWidthFromPersistedStore("AckDateTime", ResConstants.AlarmAckColumnAcknowledgedDate, 110);

            FlexGrid.Columns["AckGMTDateTime"].HeaderText = ResConstants.AlarmAckColumnAcknowledgedGMTTime;
            FlexGrid.Columns["AckGMTDateTime"].DefaultCellStyle.Format = "t";
            FlexGrid.Columns["AckGMTDateTime"].Width = LoadColumnWidthFromPersistedStore("AckGMTDateTime", ResConstants.AlarmAckColumnAcknowledgedGMTTime, 110);

            FlexGrid.Columns["AcknowledgedBy"].HeaderText = ResConstants.AlarmAckColumnAcknowledgedBy;
            FlexGrid.Columns["AcknowledgedBy"].Width = LoadColumnWidthFromPersistedStore("AcknowledgedBy", ResConstants.AlarmAckColumnAcknowledgedBy, 125);

            FlexGrid.Columns["SITE_Name"].HeaderText = ResConstants.AlarmAckColumnSite;
            FlexGrid.Columns["SITE_Name"].Width = LoadColumnWidthFromPersistedStore("SITE_Name", ResConstants.AlarmAckColumnSite, 100);

            FlexGrid.Columns["Channel_Name"].HeaderText = ResConstants.AlarmAckColumnChannel;
            FlexGrid.Columns["Channel_Name"].Width = LoadColumnWidthFromPersistedStore("Channel_Name", ResConstants.AlarmAckColumnChannel, 100);

            FlexGrid.Columns["SCP_Name"].HeaderText = ResConstants.AlarmAckColumnPanel;
            FlexGrid.Columns["SCP_Name"].Width = LoadColumnWidthFromPersistedStore("SCP_Name", ResConstants.AlarmAckColumnPanel, 100);

            FlexGrid.Columns["Trans_Time"].HeaderText = ResConstants.MonitorTransColumnDate;
            FlexGrid.Columns["Trans_Time"].DefaultCellStyle.Format = "g";
            FlexGrid.Columns["Trans_Time"].Width = LoadColumnWidthFromPersistedStore("Trans_Time", ResConstants.MonitorTransColumnDate, 110);

            FlexGrid.Columns["GMT_Time"].HeaderText = ResConstants.MonitorTransColumnGMTTime;
            FlexGrid.Columns["GMT_Time"].DefaultCellStyle.Format = "t";
            FlexGrid.Columns["GMT_Time"].Width = LoadColumnWidthFromPersistedStore("GMT_Time", ResConstants.MonitorTransColumnGMTTime, 110);

            FlexGrid.Columns["Record_Time"].HeaderText = ResConstants.MonitorTransColumnRecordTime;
            FlexGrid.Columns["Record_Time"].DefaultCellStyle.Format = "t";
            FlexGrid.Columns["Record_Time"].Width = LoadColumnWidthFromPersistedStore("Record_Time", ResConstants.MonitorTransColumnRecordTime, 75);

            FlexGrid.Columns["Source_Name"].HeaderText = ResConstants.MonitorTransColumnTransSource;
            FlexGrid.Columns["Source_Name"].Width = LoadColumnWidthFromPersistedStore("Source_Name", ResConstants.MonitorTransColumnTransSource, 150);

            FlexGrid.Columns["TypeDescription"].HeaderText = ResConstants.MonitorTransColumnTransType;
            FlexGrid.Columns["TypeDescription"].Width = LoadColumnWidthFromPersistedStore("TypeDescription", ResConstants.MonitorTransColumnTransType, 150);

            FlexGrid.Columns["TranCodeDescription"].HeaderText = ResConstants.MonitorTransColumnTransCode;
            FlexGrid.Columns["TranCodeDescription"].Width = LoadColumnWidthFromPersistedStore("TranCodeDescription", ResConstants.MonitorTransColumnTransCode, 400);

            FlexGrid.Columns["FloorNumber"].HeaderText = ResConstants.AlarmAckColumnFloorNumber;
            FlexGrid.Columns["FloorNumber"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            FlexGrid.Columns["FloorNumber"].Width = LoadColumnWidthFromPersistedStore("FloorNumber", ResConstants.AlarmAckColumnFloorNumber, 50);

            FlexGrid.Columns["FloorName"].HeaderText = ResConstants.AlarmAckColumnFloorName;
            FlexGrid.Columns["FloorName"].Width = LoadColumnWidthFromPersistedStore("FloorName", ResConstants.AlarmAckColumnFloorName, 100);

            FlexGrid.Columns["Card_Number"].HeaderText = ResConstants.MonitorTransColumnCardNumber;
            FlexGrid.Columns["Card_Number"].Width = LoadColumnWidthFromPersistedStore("Card_Number", ResConstants.MonitorTransColumnCardNumber, 100);
            
            FlexGrid.Columns["CardHolder_Name"].HeaderText = ResConstants.MonitorTransColumnCardHolder;
            FlexGrid.Columns["CardHolder_Name"].Width = LoadColumnWidthFromPersistedStore("CardHolder_Name", ResConstants.MonitorTransColumnCardHolder, 150);
        }

        /// <summary>
        /// method loads the values from persisted store
        /// </summary>
        private void LoadValuesFromPersistedStore()
        {
            // Source and type settings are reloaded only when they already hold a value; the site,
            // engage site, channel, panel and gateway settings are always reloaded from the
            // filtered and unfiltered maps the base keeps.
            if (SourceSettings != null)
            {
                SourceSettings = LoadMemberSettings("AlarmAckSourceSettings", SourceSettings);
            }

            if (TypeSettings != null)
            {
                TypeSettings = LoadMemberSettings("AlarmAckTypeSettings", TypeSettings);
            }

            this.SiteSettings = this.LoadMemberSettings("SiteSettings",
                                                        this._mapSiteIdToSettingsFiltered,
                                                        this._mapSiteIdToSettingsUnfiltered);
            this.EngageSiteSettings = this.LoadMemberSettings("EngageSiteSettings",
                                                              this._mapEngageSiteIdToSettingsFiltered,
                                                              this._mapEngageSiteIdToSettingsUnfiltered);
            this.ChannelSettings = this.LoadMemberSettings("ChannelSettings",
                                                           this._mapChannelIdToSettingsFiltered,
                                                           this._mapChannelIdToSettingsUnfiltered);
            this.PanelSettings = this.LoadMemberSettings("PanelSettings",
                                                         this._mapControllerIdToSettingsFiltered,
                                                         this._mapControllerIdToSettingsUnfiltered);
            this.GatewaySettings = this.LoadMemberSettings("GatewaySettings",
                                                           this._mapGatewayIdToSettingsFiltered,
                                                           this._mapGatewayIdToSettingsUnfiltered);
        }

        /// <summary>
        /// method loads the column values from the persisted store
        /// </summary>
        [Localizable(false)]
        private void LoadColumnValuesFromPersistedStore()
        {
            // Called after every grid refresh, not only once. Each assignment reads the stored
            // flag, with the current field or base value as the default, and the property setter
            // reapplies the visibility, so columns recreated by a new data source get their stored
            // visibility again. The device column shows only when it is stored as visible and at
            // least one plugin is loaded.
            try
            {
                //Following code added for Bug#28246 - starts
                ColumnDevice = LoadMemberBool("AlarmAckDevice", _deviceVisible) && PluginManager.PluginManager.Instance.Plugins.Count > 0;
                ColumnPriority = LoadMemberBool("AlarmAckPriority", _bPriorityVisible);
                ColumnAcknowledgedDate = LoadMemberBool("AlarmAckAcknowledgedDate", _bAcknowledgedDate);
                ColumnAcknowledgedGMTTime = LoadMemberBool("AlarmAckAcknowledgedGMTTime", _bAcknowledgedGMTTime);
                ColumnAcknowledgedBy = LoadMemberBool("AlarmAckAcknowledgedBy", _bAcknowledgedBy);
                ColumnSite = LoadMemberBool("AlarmAckSite", _bColumnSiteVisible);
                ColumnChannel = LoadMemberBool("AlarmAckChannel", _bColumnChannelVisible);
                ColumnPanel = LoadMemberBool("AlarmAckPanel", base.ColumnPanel);
                ColumnDate = LoadMemberBool("AlarmAckDate", base.ColumnDate);
                ColumnGMTTime = LoadMemberBool("GMT Time", base.ColumnGMTTime);
                ColumnRecordTime = LoadMemberBool("AlarmAckRecord Time", _bColumnRecordTimeVisible);
                ColumnPoint = LoadMemberBool("AlarmAckPoint", base.ColumnPoint);
                FloorNumber = LoadMemberBool("AlarmAckFloorNumber", _bColumnFloorNumberVisible);
                FloorName = LoadMemberBool("AlarmAckFloorName", _bColumnFloorNameVisible);
                ColumnType = LoadMemberBool("AlarmAckType", _bColumnTypeVisible);
                ColumnAction = LoadMemberBool("AlarmAckAction", base.ColumnAction);
                ColumnCardNumber = LoadMemberBool("AlarmAckCardNumber", _bColumnCardNumberVisible);
                ColumnCardHolder = LoadMemberBool("AlarmAckCardHolder", _bColumnCardHolderVisible);
                //Code added for Bug#28246 - ends
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // The error is traced and rethrown; from ProcessTransactionOnWindowThread it
                // passes back through Invoke into the background loop, which then ends.
                throw;
            }
        }
        /// <summary>
        /// Method loads the form info from the users state
        /// </summary>
        private void LoadFormInfoFromUsersState()
        {
            IDFormInfo savedFormInfo = null;

            // Restores the position, size, window state and extra state saved under STATEKEY
            // through the base FormInfo; when nothing has been saved yet, the form keeps its
            // current bounds.
            if (State.Contains(STATEKEY))
            {
                savedFormInfo = (IDFormInfo)State[STATEKEY];
                FormInfo.Location = savedFormInfo.Location;
                FormInfo.Size = savedFormInfo.Size;
                FormInfo.WindowState = savedFormInfo.WindowState;
                FormInfo.FormMiscState = savedFormInfo.FormMiscState;
                SetFormInfo();
            }
        }

        /// <summary>
        /// Method call the method to save form info to users state
        /// </summary>
        private void SaveFormInfoToUsersState()
        {
            var newFormInfo = new IDFormInfo();

            // Saves only while the window is in the normal state, so maximizing or minimizing
            // keeps the last normal bounds and the stored window state is always Normal. It runs
            // on every move, every resize end and on close.
            if (WindowState.Equals(FormWindowState.Normal))
            {
                newFormInfo.Location = Location;
                newFormInfo.Size = Size;
                newFormInfo.WindowState = WindowState;
                newFormInfo.FormMiscState = FormInfo.FormMiscState;
                State[STATEKEY] = newFormInfo;
            }
        }
        /// <summary>
        /// Method to load the Un cleared alarm acknowledgements
        /// </summary>
        /// <returns>Returns the datatable</returns>
        [Localizable(false)]
        private DataTable LoadUnClearedAlarmAcknowledgements()
        {
            // Reads every uncleared alarm acknowledgement through the stored procedure, passing -1
            // as the transaction id, then drops rows the user may not manage, keys the table by
            // AlarmAck_ID, applies the sort and fills in localized type and action texts. It opens
            // its own connection on each call and runs on whichever thread calls it: the
            // background reader, or the UI thread when the repeat-sound timer calls it.
            DataTable dtUnclearedAlarmAck = new DataTable();

            using (var dbConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                var dbCommand = new SqlCommand("ID_AlarmAckTransRead", dbConn);
                dbCommand.CommandType = CommandType.StoredProcedure;

                var transactionID = new SqlParameter("@Transaction_ID", SqlDbType.BigInt);
                
                transactionID.SetLong(-1);

                dbCommand.Parameters.Add(transactionID);
                dbConn.Open();
                using (var sqlReader = dbCommand.ExecuteReader())
                {
                   dtUnclearedAlarmAck.Load(sqlReader);
                }
            }

            // Filtering runs before the key, the sort and the translation, so rows that are
            // removed are never translated.
            dtUnclearedAlarmAck = PerformHardwareFiltering(dtUnclearedAlarmAck);
            DataColumn[] keyColumns = { dtUnclearedAlarmAck.Columns["AlarmAck_ID"] };
            // The primary key lets DataTable.Merge in ProcessTransactionOnWindowThread match fresh
            // rows to rows already shown instead of appending duplicates.
            dtUnclearedAlarmAck.PrimaryKey = keyColumns;
            // The grid binds through the table's default view, so this sort string decides the
            // order of the rows on screen.
            dtUnclearedAlarmAck.DefaultView.Sort = _sortString;
            TranslateColumnsToLocalCulture(dtUnclearedAlarmAck);

            return dtUnclearedAlarmAck;
        }

        /// <summary>
        /// Method to translate columns of Type and Description to local culture resource values
        /// </summary>
        /// <param name="dtUnclearedAlarmAck">datatable containing the standard invariant english values</param>
        private void TranslateColumnsToLocalCulture(DataTable dtUnclearedAlarmAck)
        {
            // transform TransactionTypeID and Tran_Code to current culture strings
            foreach (DataRow row in dtUnclearedAlarmAck.Rows)
            {
                // Each row is translated on its own: a DBNull or non-numeric id makes short.Parse
                // throw, and only that row keeps its database text.
                try
                {
                    // create dependent input variables
                    var sourceTypeId = short.Parse(row["SourceType_ID"].ToString());
                    var transactionTypeId = short.Parse(row["TransactionType_ID"].ToString());
                    var tranCode = short.Parse(row["Tran_Code"].ToString());
                    // single lookups
                    string transTypeDescription = _transTypeCache.GetType((MercurySCPTransType)transactionTypeId);
                    string tranCodeDescription = _transDescriptionCache.GetDescription(sourceTypeId, transactionTypeId, tranCode);
                    // update table with new values
                    row["TypeDescription"] = transTypeDescription;
                    row["TranCodeDescription"] = tranCodeDescription;
                }
                catch
                {
                    // translation failures are ignored; the invariant values stay in place
                }
            }
            
        }

        /// <summary>
        /// Method for performing hardware filtering when users read the alarm ack transaction
        /// </summary>
        /// <param name="unfilteredDataTable">The unfiltered datatable</param>
        /// <returns>Returns the filter data tabled based on the hardware filters</returns>
        private DataTable PerformHardwareFiltering(DataTable unfilteredDataTable)
        {
            // Works in place, removing rows from the table passed in and returning that same
            // instance. Security administrators keep every row; for everyone else each row needs
            // Manage permission on its source object, checked under a type name built from the
            // source type and namespace.
            DataTable filteredDataTable = unfilteredDataTable;

            if (!_principal.IsInRole(RoleName.SecurityAdministrator))
            {
                var rowsToRemove = new List<DataRow>();

                // Cache up permission verification results to minimize dblinq roundtrips.
                // Store map of ids we have already checked, key = type name (e.g: "Manage Alarms.Card"), value = ids without permission (e.g: 1, 2, 3, etc).
                var verifiedPermissions = new Dictionary<string, List<int>>();

                foreach (DataRow row in unfilteredDataTable.Rows)
                {
                    var sourceType = (MercurySCPTransSrcType)(short)Convert.ToInt32(row["SourceType_ID"]);
                    var sourceDbId = Convert.ToInt32(row["Source_DB_ID"]);
                    var nameSpaceId = Convert.ToInt16(row["NameSpace_ID"]);
                    var alreadyDenied = false;

                    var typeName = GetTypeNameFromSourceType(sourceType, nameSpaceId);
                    // Only denials are cached: an id found without permission is recorded, so
                    // later rows for the same object skip the lookup, while permitted ids are
                    // checked again for every row that references them.
                    if (verifiedPermissions.ContainsKey(typeName))
                    {
                        alreadyDenied = verifiedPermissions[typeName].Contains(sourceDbId);
                    }
                    else
                    {
                        verifiedPermissions.Add(typeName, new List<int>());
                    }

                    // if it was denied before or there is no manage permission in the group chain, remove it
                    if (alreadyDenied ||
                        !GroupSecurity.UserHasObjectPermission(sourceDbId, typeName, AccessPermissionType.Manage))
                    {
                        if (!verifiedPermissions[typeName].Contains(sourceDbId))
                            verifiedPermissions[typeName].Add(sourceDbId);

                        rowsToRemove.Add(row);
                    }
                }

                // Removal waits until the loop ends because deleting rows while enumerating the
                // table's Rows would throw.
                rowsToRemove.ForEach(row => filteredDataTable.Rows.Remove(row));
            }

            return filteredDataTable;
        }

        /// <summary>
        /// Method for deleting the cleared alarms from the datatable
        /// </summary>
        /// <param name="dtFreshData">The datatable  with fresh data</param>
        /// <param name="dtExistingTable">The datatable containing the existing data</param>
        private static void DeleteClearedAlarmsFromDataTable(DataTable dtFreshData, DataTable dtExistingTable)
        {
            // Removes from the displayed table every alarm whose AlarmAck_ID no longer appears in
            // the fresh read; rows still present are updated afterwards by Merge. Example: shown
            // ids 3, 5 and 8 with fresh ids 5, 8 and 9 remove 3, and the merge then adds 9.
            var rowsToRemove = new List<DataRow>();

            foreach (DataRow row in dtExistingTable.Rows)
            {
                var alarmKey = row["AlarmAck_ID"].GetLong();
                var foundRows = dtFreshData.Select("AlarmAck_ID = " + alarmKey);
                if (foundRows == null || foundRows.Length == 0)
                {
                    rowsToRemove.Add(row);
                }
            }
            foreach (var row in rowsToRemove)
                dtExistingTable.Rows.Remove(row);

        }

        private delegate bool BoolSecurityRightsSignatureHandler(string roleName);
        /// <summary>
        /// Must run on the UI thread because it reads MdiParent; a call from another thread is
        /// re-dispatched with Invoke and blocks until the answer comes back.
        /// </summary>
        private bool CheckSecurityRight(string roleName)
        {
            bool inRole = false;
            if (InvokeRequired)
            {
                var returnBoolSignatureCaller = new BoolSecurityRightsSignatureHandler(CheckSecurityRight);
                inRole = (bool)Invoke(returnBoolSignatureCaller, new object[] { roleName });
            }
            else
            {
                //Primary login user is Generic Principal type user.
                if (Thread.CurrentPrincipal is GenericPrincipal)
                {
                    // On the first check the generic principal set at login is replaced by a role
                    // principal built from the logged-in user identity, so IsInRole consults the
                    // role provider; later checks find the role principal and reuse it.
                    Thread.CurrentPrincipal = new RolePrincipal(
                        ((IMainFormAccessMethods)MdiParent).CurrentlyLoggedInUserIdentity);
                }
                inRole = Thread.CurrentPrincipal.IsInRole(roleName);
            }

            return inRole;
        }

        /// <summary>
        /// Method to check how many alarms the user should be notified of
        /// </summary>
        /// <param name="alarmsRequiringAttention">Passing the variable in by reference</param>
        /// <param name="alarmsNotAcknowledged">Passing the variable in by reference</param>
        private void UnAcknowledgeAlarmCount(out int alarmsRequiringAttention, out int alarmsNotAcknowledged)
        {
            // Counts only rows in the NotAcknowledgedAndCleared state: each one counts as not
            // acknowledged, and those without a true UserHasBeenNotified also count as needing
            // attention. Example: three such rows, one already marked, give 2 needing attention
            // and 3 not acknowledged.
            var howManyNotAcknowledged = 0;
            var howManyRequireAttention = 0;
            DataTable dtUtils = (DataTable)FlexGrid.DataSource;

            lock (this)
            {
                foreach (DataRow row in dtUtils.Rows)
                {
                    var alarmAckID = Convert.ToInt64(row["AlarmAck_ID"]);
                    AckClearedEnum ackCleared = (AckClearedEnum)Convert.ToInt32(row["AckCleared_ID"]);
                    bool requiredUserNotification = false;

                    if (ackCleared == AckClearedEnum.NotAcknowledgedAndCleared)
                    {
                        requiredUserNotification = row["UserHasBeenNotified"].GetBool(false);
                        if (!requiredUserNotification)
                        {
                            howManyRequireAttention += 1;
                        }
                        howManyNotAcknowledged += 1;
                    }
                }
            }
            alarmsRequiringAttention = howManyRequireAttention;
            alarmsNotAcknowledged = howManyNotAcknowledged;
        }

        /// <summary>
        /// Method to notify logged in user of the alarms 
        /// </summary>
        private void NotifyLoggedInUserOfAlarms()
        {
            int alarmsRequiringAttention = 0;
            int alarmsNotAcknowledged = 0;

            UnAcknowledgeAlarmCount(out alarmsRequiringAttention, out alarmsNotAcknowledged);

            // Raises the window only when some alarm still needs attention and the user holds the
            // AppComesForward right. Nothing here marks alarms as notified, so every refresh
            // raises the window again until MarkAsNotified runs.
            if (alarmsRequiringAttention > 0 && CheckSecurityRight(RoleName.AppComesForward))
            {
                if (ParentForm.WindowState == FormWindowState.Minimized)
                {
                    ParentForm.WindowState = FormWindowState.Normal;
                }

                // Setting TopMost on and then off brings the main window in front of other
                // applications without leaving it always on top.
                ParentForm.TopMost = true;
                ParentForm.TopMost = false;
                if (WindowState == FormWindowState.Minimized)
                {
                    WindowState = FormWindowState.Normal;
                }
                BringToFront();
            }
        }

        /// <summary>
        /// Method to set the Style for the rows
        /// </summary>
        [Localizable(false)]
        private void SetRowStyles()
        {
            // Gives each row whose AckCleared_ID is NotAcknowledgedAndCleared the shared blink
            // style and every other row, including rows with no value, the default style. It runs
            // after each refresh so newly added rows pick up a style. Exceptions are traced and
            // rethrown only when the application exception handler returns true.
            try
            {
                foreach (DataGridViewRow gridRow in FlexGrid.Rows)
                {
                    if (gridRow.Cells["AckCleared_ID"].Value != DBNull.Value)
                    {
                        //unacknowledged alarms will blink
                        //modified for SC 428832
                        int hasBeenCleared = Convert.ToInt32(gridRow.Cells["AckCleared_ID"].Value);
                        if (hasBeenCleared == (int)AckClearedEnum.NotAcknowledgedAndCleared)
                        {
                            // Whichever of this method and the blink timer runs first creates the
                            // blink style; both then share that same instance.
                            if (!_mapStyleKeyToStyle.ContainsKey("Blink"))
                            {
                                _mapStyleKeyToStyle.Add("Blink", new DataGridViewCellStyle());
                            }
                            gridRow.DefaultCellStyle = _mapStyleKeyToStyle["Blink"];
                        }
                        else
                        {
                            gridRow.DefaultCellStyle = _defaultCellStyle;
                        }
                    }
                    else
                    {
                        gridRow.DefaultCellStyle = _defaultCellStyle;
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        #region Eventing

        /// <summary>
        /// Overridden method to register to the AlarmAck update event interest
        /// </summary>
        protected override void SubscribeAdditionalInterest()
        {
            base.SubscribeAdditionalInterest();

            // Removing the handler before adding it keeps a single subscription when this runs
            // more than once, so one update event does not queue duplicate reads.
            ASIObject.EventClient.AlarmAckUpdateEventReceived -= EventClient_AlarmAckUpdateEventReceived;
            ASIObject.EventClient.AlarmAckUpdateEventReceived += EventClient_AlarmAckUpdateEventReceived;
            ASIObject.EventClient.SubscribeToAlarmAckUpdateEvents();
        }

        /// <summary>
        /// Overridden method to unregister to the AlarmAck update event interest
        /// </summary>
        protected override void UnsubscribeAdditionalInterest()
        {
            base.UnsubscribeAdditionalInterest();

            ASIObject.EventClient.AlarmAckUpdateEventReceived -= EventClient_AlarmAckUpdateEventReceived;
            ASIObject.EventClient.UnsubscribeToAlarmAckUpdateEvents();
        }

        #endregion

        protected override PluginAction RetrievePluginAction(PluginPointDeviceLink device)
        {
            // Returns the first plugin action flagged for alarm acknowledgement that targets the
            // device's namespace, or null when none does.
            return
                PluginManager.PluginManager.Instance.Actions.
                    Where(action => action.IsAlarmAcknowledgement && action.TargetNamespaceIds.ContainsKey(device.PluginDeviceNamespace_Id)).FirstOrDefault();
        }

        protected override XDocument GetPluginActionConfiguration(PluginAction action)
        {
            return action.AlarmAcknowledgementActionConfig;
        }

        /// <summary>
        /// Overrides the base Retrieve transaction and retrieve the desire transaction details
        /// to send to plugins
        /// </summary>
        /// <param name="row">Datagrid row</param>
        /// <returns>transaction details</returns>
        [Localizable(false)]
        protected override PluginTransactionDetails RetrieveTransactionDetails(DataGridViewRow row)
        {
            // Builds plugin details from the grid cells. Times and card number that fail to parse,
            // such as a DBNull cell, become MinValue, so plugins can tell a missing value from a
            // real one.
            var transactionDetails = new PluginTransactionDetails();

            DateTime outTime = DateTime.MinValue;
            if (DateTime.TryParse(row.Cells["Trans_Time"].Value.ToString(), out outTime))
                transactionDetails.TransactionTime = outTime;
            else
                transactionDetails.TransactionTime = DateTime.MinValue;

            DateTime outGmtTime = DateTime.MinValue;
            if (DateTime.TryParse(row.Cells["GMT_Time"].Value.ToString(), out outGmtTime))
                transactionDetails.GmtTime = outGmtTime;
            else
                transactionDetails.GmtTime = DateTime.MinValue;

            DateTime outRecordTime = DateTime.MinValue;
            if (DateTime.TryParse(row.Cells["Record_Time"].Value.ToString(), out outRecordTime))
                transactionDetails.RecordTime = outRecordTime;
            else
                transactionDetails.RecordTime = DateTime.MinValue;

            long outCardNumber = long.MinValue;
            if (long.TryParse(row.Cells["Card_Number"].Value.ToString(), out outCardNumber))
                transactionDetails.CardNumber = outCardNumber;
            else
                transactionDetails.CardNumber = long.MinValue;

            transactionDetails.CardholderName = row.Cells["CardHolder_Name"].Value.ToString();
            transactionDetails.Site = row.Cells["SITE_Name"].Value.ToString();
            transactionDetails.Channel = row.Cells["Channel_Name"].Value.ToString();
            transactionDetails.Controller = row.Cells["SCP_Name"].Value.ToString();
            transactionDetails.Point = row.Cells["Source_Name"].Value.ToString();
            transactionDetails.TransactionType = row.Cells["TypeDescription"].Value.ToString();
            transactionDetails.TransactionCodeDescription = row.Cells["TranCodeDescription"].Value.ToString();

            return transactionDetails;
        }

        /// <summary>
        /// method to perform functions when the form is loaded
        /// </summary>
        /// <param name="sender">Sender object</param>
        /// <param name="e">Evenet argument</param>
        [Localizable(false)]
        private void AlarmAckTrans_Load(object sender, EventArgs e)
        {
            try
            {
                // All setup is skipped in the designer and when the media player could not be
                // created, which leaves an empty window. Settings and persisted values load before
                // the event client is initialised and the first read is queued; the move and
                // resize handlers are attached only after the saved bounds are restored, so the
                // restore itself does not trigger a save.
                if (!base.DesignMode && _isMediaPlayerAvailable)
                {
                    Text = ResConstants.AlarmAckWindowName;
                    PopulateSettings();
                    LoadValuesFromPersistedStore();
                    SetCaptureStatusMessageText(ResConstants.MonitorTransCapturingTransactions);
                    InitializeLocalASI();
                    LoadFormInfoFromUsersState();
                    ResizeEnd += AlarmAckTrans_ResizeEnd;
                    LocationChanged += AlarmAckTrans_LocationChanged;
                    // Queues the first read; rows appear only once the background reader, started
                    // by this call, has loaded them.
                    ReadTransaction(null);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// method to save the Form info when the user releases the resizing
        /// </summary>
        /// <param name="sender">Sender object</param>
        /// <param name="e">Event argument</param>
        [Localizable(false)]
        private void AlarmAckTrans_ResizeEnd(object sender, EventArgs e)
        {
            try
            {
                SaveFormInfoToUsersState();
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// method to save the Form info when the form is moved
        /// </summary>
        /// <param name="sender">Sender object</param>
        /// <param name="e">Event argument</param>
        [Localizable(false)]
        private void AlarmAckTrans_LocationChanged(object sender, EventArgs e)
        {
            try
            {
                SaveFormInfoToUsersState();
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// method to execute when form is closed
        /// </summary>
        /// <param name="sender">Sender object</param>
        /// <param name="e">Event argument</param>
        [Localizable(false)]
        private void AlarmAckTrans_FormClosed(object sender, FormClosedEventArgs e)
        {
            try
            {
                // Clearing the flag ends the background reader loop at its next check, at most
                // about a second later.
                _processTransactions = false;
                SaveFormInfoToUsersState();
                SaveColumnWidthsToPersistedStore();
                // The player is stopped only if it exists and is not already stopped, so closing
                // does not leave a sound playing.
                if (_isMediaPlayerAvailable && _windowsMediaPlayer.playState != WMPLib.WMPPlayState.wmppsStopped)
                {
                    var windowsMediaPlayer = _windowsMediaPlayer as WMPLib.WindowsMediaPlayerClass;
                    windowsMediaPlayer.controls.stop();
                }
                
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        private void SetupSoundPlayerProperties()
        {
            // Both values come from configuration and are clamped by the helpers below: the
            // interval sets the length of a timer tick, and the count sets how many ticks pass
            // between replays.
            _soundRefreshIntervalCount = SoundRepeatIntervalCount();
            _timerRepeatSound.Interval = SoundRepeatIntervalDuration();
        }

        private static int SoundRepeatIntervalCount()
        {
            int soundRepeatIntervalCount = 10;
            var recordingRepeatIntervalCountSetting = ConfigValue.ReadValue("SoundRepeatInterval",
                soundRepeatIntervalCount.ToString());
            int count;
            // A missing setting yields the default 10; text that does not parse leaves count at 0,
            // which the clamp raises to 1. Example: 900 becomes 600, and abc becomes 1.
            int.TryParse(recordingRepeatIntervalCountSetting, out count);
            //limit between 1 and 600
            //SC Bug - 408959 upper limit should be greater than 1
            if (count < 1)
            {
                count = 1;
            }
            if (count > 600)
            {
                count = 600;
            }

            return count;
        }

        private static int SoundRepeatIntervalDuration()
        {
            int soundRepeatIntervalDuration = 1000;
            var recordingRepeatIntervalDurationSetting = ConfigValue.ReadValue("SoundRepeatIntervalDuration",
                soundRepeatIntervalDuration.ToString());
            int intervalDuration;
            // Unparsable text leaves 0, and anything below 50 becomes 50 milliseconds; there is no
            // upper bound. Example: 20 becomes 50, while 1500 stays 1500.
            int.TryParse(recordingRepeatIntervalDurationSetting, out intervalDuration);
            //lower limit should be at least 50 ms
            if (intervalDuration < 50)
            {
                intervalDuration = 50;
            }

            return intervalDuration;
        }

        private void _timerRepeatSound_Tick(object sender, EventArgs e)
        {
            // Drives sound repetition: with the counter at 0 it calls PlayHighPrioritySound, and
            // while the player is not playing the counter climbs to _soundRefreshIntervalCount and
            // then wraps to 0. Example with count 10 and a 1000 ms interval, starting from 1 after
            // a sound: once playback ends, ticks raise the counter to 10, the next tick resets it
            // to 0 and the one after replays, roughly eleven seconds after the sound ended.
            if (_isMediaPlayerAvailable)
            {
                //If there are no alarms to acknowledge, stop playing the sound
                if (FlexGrid.Rows.Count == 0 && _windowsMediaPlayer.playState != WMPLib.WMPPlayState.wmppsStopped)
                {
                    // With an empty grid, playback stops and the counter resets, so the next alarm
                    // to arrive is sounded at the next tick instead of after a full wait.
                    var windowsMediaPlayer = _windowsMediaPlayer as WMPLib.WindowsMediaPlayerClass;
                    windowsMediaPlayer.controls.stop();

                    // Always play sound first time around
                    _nIntervalCount = 0;
                }

                // Sound File to be initiated and played again upon transactions being displayed again
                if (_nIntervalCount == 0)
                {
                    PlayHighPrioritySound();
                }

                // Wait until media player has stopped playing audio - See bug 10871
                if (_windowsMediaPlayer.playState != WMPLib.WMPPlayState.wmppsPlaying)
                {
                    // Go around _SoundRefreshIntervalCount (= SoundRepeatInterval) times (_SoundRepeatIntervalDuration sleep between) before looking to replay sound
                    if (_nIntervalCount < _soundRefreshIntervalCount)
                    {
                        _nIntervalCount++;
                    }
                    else
                    {
                        _nIntervalCount = 0;
                    }
                }
            }
        }

        [Localizable(false)]
        private void _timerBlink_Tick(object sender, EventArgs e)
        {
            try
            {
                // Toggles the shared blink style between red and the normal colours on every tick,
                // 750 ms as set in InitializeComponent. A red back colour marks the current phase,
                // so all rows using the style flash in step.
                if (!_mapStyleKeyToStyle.ContainsKey("Blink"))
                {
                    _mapStyleKeyToStyle.Add("Blink", new DataGridViewCellStyle());
                }
                DataGridViewCellStyle style = _mapStyleKeyToStyle["Blink"];
                if (style != null)
                {
                    if (style.BackColor == Color.Red)
                    {
                        style.ForeColor = SystemColors.ControlText;
                        style.BackColor = SystemColors.Window;
                        style.SelectionForeColor = SystemColors.HighlightText;
                        style.SelectionBackColor = SystemColors.Highlight;
                    }
                    else
                    {
                        style.ForeColor = SystemColors.HighlightText;
                        style.BackColor = Color.Red;
                        style.SelectionForeColor = SystemColors.HighlightText;
                        style.SelectionBackColor = Color.Purple;
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        private void EventClient_AlarmAckUpdateEventReceived(object sender,
                                                          TelmeVan.Access.Eventing.AlarmAckUpdates.
                                                              AccessAlarmAckUpdateEventArgs args)
        {
            // The arguments are not read: every alarm-ack update queues a full reread.
            ReadTransaction(null);
        }

        protected override void ReadTransaction(SCPReplyTransaction transaction)
        {
            // Starts the background reader the first time, or again after it ended through an
            // exception, then queues a request unless one is already pending. The transaction
            // argument is stored but never read, because the reader just clears the queue and
            // reloads everything. Example: three calls within one second produce a single database
            // read.
            if (_readTransactionThread == null)
            {
                _processTransactions = true;
                _readTransactionThread = new System.Threading.Thread(ProcessTransactions);
                _readTransactionThread.Name = "Alarm Ack Trans Processor";
                // A background thread does not keep the process alive once the UI exits.
                _readTransactionThread.IsBackground = true;
                _readTransactionThread.Start();
            }

            lock (_criticalSection)
            {
                if (_transactionsToProcess.Count == 0)
                {
                    _transactionsToProcess.Enqueue(transaction);
                }
            }
        }

        private void ProcessTransactions()
        {
            try
            {
                // Polls once a second. When a request is pending, it clears the queue under the
                // lock, then reads and hands the table to the UI thread outside the lock, so new
                // requests can queue during a slow read and are served on the next pass. Any
                // exception ends the loop and clears _readTransactionThread, so the next
                // ReadTransaction starts a fresh thread.
                bool process = false;
                while (_processTransactions)
                {
                    lock (_criticalSection)
                    {
                        if (_transactionsToProcess.Count > 0)
                        {
                            _transactionsToProcess.Clear();
                            process = true;
                        }
                    }

                    if (process)
                    {
                        DataTable dtAlarmAck = LoadUnClearedAlarmAcknowledgements();
                        ProcessTransactionOnWindowThread(dtAlarmAck);
                        process = false;
                    }

                    System.Threading.Thread.Sleep(1000);
                }
            }
            catch (Exception)
            {
                _readTransactionThread = null;
            }
        }

        private void ProcessTransactionOnWindowThread(object obj_dtAlarms)
        {
            // Re-dispatches itself onto the UI thread with Invoke, which blocks the background
            // reader until the grid update finishes, so reads never overlap an update.
            if (InvokeRequired)
            {
                var del = new VoidObjectSignatureHandler(ProcessTransactionOnWindowThread);
                Invoke(del, new object[] { obj_dtAlarms });
                return;
            }

            DataTable dtFreshData = (DataTable)obj_dtAlarms;
            bool playAlarmSound = false;

            int priorityId;
            int triggerId;
            // Whether to sound is decided from the fresh data before it reaches the grid: sound
            // plays only when the most urgent unacknowledged alarm differs from the last one
            // sounded. Example: with 7 last sounded, a fresh most urgent 7 plays nothing, while 12
            // plays.
            long highestPriorityAlarmAckId = HighestPriorityAlarmAckId(dtFreshData, out priorityId, out triggerId);
            if (highestPriorityAlarmAckId != -1)
            {
                playAlarmSound = _lastSoundAck_Id != highestPriorityAlarmAckId;
            }

            // if nothing is in the window (or just the New row) there is no need to merge data
            if (FlexGrid.DataSource == null || FlexGrid.Rows.Count <= 1)
            {
                // A new source gets the UserHasBeenNotified column, which no read supplies; merged
                // reads keep the existing column and its values for rows already shown, and rows
                // they add start with no value there.
                dtFreshData.Columns.Add(new DataColumn("UserHasBeenNotified", typeof(bool)));

                // Binding a new table recreates the grid columns, which is why RenameDataColumns
                // follows immediately.
                FlexGrid.DataSource = dtFreshData;
                RenameDataColumns();
            }
            else
            {
                DataTable dtExisting = (DataTable)FlexGrid.DataSource;
                // Cleared alarms are removed first, then Merge, matching on the AlarmAck_ID
                // primary key, updates the rows still present and appends new ones; the existing
                // table's view sort keeps the grid order.
                DeleteClearedAlarmsFromDataTable(dtFreshData, dtExisting);
                // merge data into existing table
                dtExisting.Merge(dtFreshData);
            }

            // Done after the above datagrid fill code to avoid the "Cannot perform this operation on a system-generated column" exception at launch
            LoadColumnValuesFromPersistedStore();

            // The plugin column is inserted at index 0 only when it is not already there, so
            // repeated refreshes keep a single device column; every later step that reads cell 0
            // depends on this.
            if (!(_dataGridViewTransactions.Columns[0] is DataGrid.DataGridViewPluginComboBoxColumn))
            {
                _dataGridViewTransactions.Columns.Insert(0,
                                                          new DataGrid.DataGridViewPluginComboBoxColumn
                                                          {
                                                              HeaderText = ResUI.AlarmAckColumnDevice,
                                                              Width =
                                                                  LoadColumnWidthFromPersistedStore("AlarmAckDevice",
                                                                                                    ResUI.
                                                                                                        AlarmAckColumnDevice,
                                                                                                    58)
                                                          });
            }
            _dataGridViewTransactions.Columns[0].Visible = ColumnDevice;

            // columns are not sortable
            foreach (DataGridViewColumn col in FlexGrid.Columns)
            {
                // Header-click sorting is turned off, so the view's sort string alone decides the
                // order of the rows.
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
            }

            //apply fancy colors to the rows
            SetRowStyles();

            //process plugin formatting
            foreach (DataGridViewRow row in _dataGridViewTransactions.Rows)
            {
                // Each row's plugin cell is filled from the devices linked to the row's source:
                // with linked devices the cell becomes editable with window colours, otherwise it
                // stays read-only.
                var cell = (DataGrid.DataGridViewPluginComboBoxCell) row.Cells[0];

                var data = (DataRowView) row.DataBoundItem;

                // These casts unbox the row values straight to short, so each of these data
                // columns must hold Int16 values; a column of another type makes the cast throw.
                var sourceTypeId = (short) data.Row["SourceType_ID"];
                var nameSpaceId = (short) data.Row["NameSpace_ID"];
                var sourceDbId = (short) data.Row["Source_DB_ID"];

                var tranCode = (short) data.Row["Tran_Code"];
                var transactionTypeID = (short) data.Row["TransactionType_ID"];

                var items = GetAssociatedPluginItems(cell, sourceTypeId, nameSpaceId, sourceDbId, tranCode,
                                                     transactionTypeID);
                if (items.Count > 0)
                {
                    cell.Items.Clear();
                    cell.Items.AddRange(items);
                    cell.ReadOnly = false;
                    cell.Style.BackColor = SystemColors.Window;
                    cell.Style.SelectionBackColor = SystemColors.Window;
                }
                else
                {
                    cell.ReadOnly = true;
                }
            }

            if (playAlarmSound)
            {
                highestPriorityAlarmAckId = HighestPriorityAlarmAckId(dtFreshData, out priorityId, out triggerId);
                if (highestPriorityAlarmAckId != -1)
                {
                    PlaySoundForAlarmAck(highestPriorityAlarmAckId, triggerId, priorityId);
                }
                // Setting the counter to 1 keeps the repeat-sound timer from replaying at once; it
                // waits a full round after this sound ends.
                _nIntervalCount = 1;
            }
            //Bug 14844
            //Bug-364439 & 364443
            //Do not notify user when acknowledgement dialog is open
            if (_acknowledgeDialogOpen == null)
            {
                // Skipping this while the dialog is modal keeps a refresh from raising the main
                // window over the open dialog.
                NotifyLoggedInUserOfAlarms();
            }

            //Deselect rows
            _dataGridViewTransactions.ClearSelection();
            // Clearing the selection after each refresh leaves no row highlighted, and Invalidate
            // repaints so the style changes show at once.
            _dataGridViewTransactions.Invalidate();
            
        }

        [Localizable(false)]
        protected override void CommandActionClickEvent(object sender, EventArgs e)
        {
            try
            {
                // The properties dialog is disposed after use. Only OK reloads the settings,
                // renews the transaction subscription with the new filter spec when the event
                // client is available, and queues a reread.
                using (var frmCap = new AlarmAckTransProperties())
                {
                    DialogResult result = frmCap.ShowDialog();

                    if (result == DialogResult.OK)
                    {
                        //Resubscribe to the transaction events.
                        //Read transactions based on the new filters
                        LoadValuesFromPersistedStore();
                        if (ASIObject != null && ASIObject.EventClient != null && ASIObject.EventClient.IsAvailable)
                        {
                            ASIObject.EventClient.SubscribeToTransactionEvents(BuildFilterSpec(), this);
                        }
                        ReadTransaction(null);
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                DisplayMessageBox("Source:" + ex.Source + ", Description:" + ex.Message);
                AppContext.One.ExHandler.Handle(ex);
            }
        }


        [Localizable(false)]
        protected override void FlexGridDoubleClickEvent(object sender, EventArgs e)
        {
            try
            {
                if (FlexGrid.SelectedRows.Count > 0)
                {
                    DataGridViewRow gridRow = FlexGrid.SelectedRows[0];
                    // The dialog is built from the AlarmAckTransaction_ID cell of the first
                    // selected row, not from AlarmAck_ID.
                    Int64 alarmKey = Convert.ToInt64(gridRow.Cells["AlarmAckTransaction_ID"].Value);
                    //Open the acknowledgement window
                    //SC 400079
                    AlarmAckTransactionRecord tranRecord = new AlarmAckTransactionRecord(alarmKey);
                    //Fix for reader SC - 209847
                    if ((tranRecord.ParentNameSpaceId >= 153) && (tranRecord.ParentNameSpaceId <= 161))
                    {
                        // For a parent namespace from 153 to 161 inclusive, the record is
                        // redirected to namespace 152 with the parent node as its source before
                        // plugin items are looked up, so the lookup uses the parent's device
                        // links.
                        tranRecord.NameSpaceID = 152; //Onboard Readers
                        tranRecord.SourceDBID = tranRecord.ParentNodeId;
                    }
                    // With linked plugin devices the dialog that offers them is used, otherwise
                    // the plain dialog; in both cases a changed acknowledgement is announced
                    // through the event client.
                    var items = GetAssociatedPluginItems(tranRecord);
                    if (items != null && items.Count > 0)
                    {
                        var frmAck = new MdiAcknowledgeAlarmDialog(tranRecord, items);
                        // The field is set before ShowDialog blocks and cleared after it returns,
                        // which suppresses window raising during any refreshes that arrive in
                        // between.
                        _acknowledgeDialogOpen = frmAck;
                        frmAck.ShowDialog();
                        if (frmAck.AlarmAckUpdated)
                             ASIObject.EventClient.NotifyAlarmAckUpdateEvent();
                    }
                    else
                    {
                        var frmAck = new AcknowledgeAlarmDialog(tranRecord);
                        _acknowledgeDialogOpen = frmAck;
                        frmAck.ShowDialog();
                        if (frmAck.AlarmAckUpdated)
                            ASIObject.EventClient.NotifyAlarmAckUpdateEvent();
                    }
                    //Read the transaction only when the user opened the acknowledgement window
                   
                    _acknowledgeDialogOpen = null;
                    // A reread is queued after the dialog closes, whether or not anything changed.
                    ReadTransaction(null);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        protected List<Plugin> GetAssociatedPluginItems(AlarmAckTransactionRecord tranRecord)
        {
            // Narrows the record ids to short for the shared lookup and passes the parent
            // namespace, which can route the lookup to the controller namespace.
            return GetAssociatedPluginItems((short)tranRecord.SourceTypeID, (short)tranRecord.NameSpaceID, (short)tranRecord.SourceDBID,
                tranRecord.TranCode, tranRecord.TransactionTypeID, tranRecord.ParentNameSpaceId);
        }

        /// <summary>
        /// The same for a row of the transactions grid, read from the row's columns; the grid has
        /// no parent namespace column.
        /// </summary>
        protected List<Plugin> GetAssociatedPluginItems(DataGrid.DataGridViewPluginComboBoxCell cell, short sourceTypeId, short nameSpaceId,
            short sourceDbId, short tranCode, short transactionTypeId)
        {
            // Passes null as the parent namespace, so for grid rows only the transaction type and
            // code can select the controller namespace.
            return GetAssociatedPluginItems(sourceTypeId, nameSpaceId, sourceDbId, tranCode, transactionTypeId, null);
        }

        private List<Plugin> GetAssociatedPluginItems(short sourceTypeId, short nameSpaceId, short sourceDbId, int tranCode,
            int transactionTypeId, int? parentNameSpaceId)
        {
            const short controllerNamespaceId = 154;

            var items = new List<Plugin>();


            // Only the listed source types can have plugin devices; any other type returns an
            // empty list without touching the database.
            var supported = false;
            switch (sourceTypeId)
            {
                case 7:
                case 8:
                case 9:
                case 10:
                case 11:
                case 13:
                case 14:
                case 21:
                case 127:
                    supported = true;
                    break;
                default:
                    {
                        supported = false;
                        break;
                    }
            }
            if (supported)
            {
                // Device links are looked up for the logged-in user through the controller
                // namespace when the parent namespace is that namespace or the transaction type
                // and code match the listed pairs, and otherwise through the row's own namespace.
                // Since && binds tighter than ||, the condition reads: parent is the controller
                // namespace, or type 191 with code 3 or 4, or type 190 with code 5 to 8. Example:
                // type 190 with code 6 uses the controller namespace; type 190 with code 2 uses
                // nameSpaceId.
                var userId = ((IMainFormAccessMethods)MdiParent).CurrentlyLoggedInUserIdentity.UserId;
                // alarms raised by the controller itself are linked through the controller name space
                var deviceMappings = (parentNameSpaceId == controllerNamespaceId
                    || transactionTypeId == 191 && (tranCode == 3 || tranCode == 4)
                    || transactionTypeId == 190
                    && (tranCode == 5 || tranCode == 6
                    || tranCode == 7 || tranCode == 8))
                ? PluginPointDeviceLink.GetLinkedDevicesWithName(userId, controllerNamespaceId, sourceDbId)
                : PluginPointDeviceLink.GetLinkedDevicesWithName(userId, nameSpaceId, sourceDbId);
                
                if (deviceMappings != null)
                {
                    foreach (var device in deviceMappings)
                    {
                        // A device is offered only when at least one alarm-acknowledgement action
                        // targets its namespace; the plugin is read for its details, then named
                        // after the link and tagged with whether it is the default.
                        var actions = PluginManager.PluginManager.Instance.Actions.Where(action => action.IsAlarmAcknowledgement && action.TargetNamespaceIds.ContainsKey(device.PluginDeviceNamespace_Id)).ToList();

                        if (actions.Count > 0)
                        {
                            var p = new Plugin(device.PluginDeviceNode_Id, device.PluginDeviceNamespace_Id);
                            p.Read();

                            p.Name = device.Name;
                            p.Tag = device.IsDefault;
                            items.Add(p);
                        }
                    }
                }
            }

            return items;
        }

        protected override void FlexGridKeyPressEvent(object sender, KeyPressEventArgs e)
        {
            // Enter arrives as the carriage return character, whose code 13 equals Keys.Enter, so
            // pressing Enter opens the acknowledgement dialog.
            if (Convert.ToInt32(e.KeyChar) == Convert.ToInt32(Keys.Enter))
            {
                //enter behave just like double click
                FlexGridDoubleClickEvent(sender, e);
            }

        }

        protected override void UpdateContextMenuForPluginDevices()
        {
            const int menuIndex = 0;

            // Rebuilds the Display All submenu for the selected row. The submenu is first hidden
            // and emptied, with click handlers detached from the old items, then gets one item per
            // plugin namespace found in the row's device cell, each tagged with that namespace's
            // items. It is shown only if at least one item was added.
            if (_dataGridViewTransactions.Columns[menuIndex] is DataGrid.DataGridViewPluginComboBoxColumn)
            {
                _toolStripMenuItemDisplayAll.Visible = false;

                // release the current event handlers to avoid leaking, we'll rebind them down below
                foreach (ToolStripMenuItem menuItem in _toolStripMenuItemDisplayAll.DropDownItems)
                    menuItem.Click -= menuItem_Click;

                _toolStripMenuItemDisplayAll.DropDownItems.Clear();

                if (_dataGridViewTransactions.SelectedRows.Count > 0)
                {
                    const int cellIndex = 0;

                    var cell = (DataGrid.DataGridViewPluginComboBoxCell) (_dataGridViewTransactions.SelectedRows[0].Cells[cellIndex]);

                    if (cell.Items.Count > 0)
                    {
                        // sort by name space so we can build a menu item for each name space
                        // with the plugin devices grouped below
                        var items =
                            new Dictionary<short, List<DataGrid.PluginCellItem>>();

                        foreach (DataGrid.PluginCellItem item in cell.Items)
                        {
                            if (items.ContainsKey(item.NamespaceId))
                                items[item.NamespaceId].Add(item);
                            else
                                items.Add(item.NamespaceId, new List<DataGrid.PluginCellItem> {item});
                        }

                        var namespaces = new List<ToolStripMenuItem>();

                        foreach (KeyValuePair<short, List<DataGrid.PluginCellItem>> kv in items)
                            if (kv.Value.Count > 0)
                            {
                                // The menu text is the namespace's display-all name, taken from
                                // the group's first item, since every item in a group shares the
                                // namespace.
                                var menuItem = new ToolStripMenuItem(
                                    PluginManager.PluginManager.Instance.GetNamespace(kv.Value[0].NamespaceId).
                                        DisplayAllName)
                                                   {Tag = kv.Value};
                                menuItem.Click += menuItem_Click;

                                namespaces.Add(menuItem);
                            }

                        if (namespaces.Count > 0)
                        {
                            namespaces.ForEach(menuItem => _toolStripMenuItemDisplayAll.DropDownItems.Add(menuItem));
                            _toolStripMenuItemDisplayAll.Visible = true;
                        }
                    }
                }
            }
        }
        protected override void ConfigureContextMenu()
        {
            // The base menu is configured first, then the two bulk commands are shown or hidden
            // from the current principal's roles.
            base.ConfigureContextMenu();
            ConfigureContextMenuAcknowledgeAll();
            ConfigureContextMenuClearAll();
        }

        private void ConfigureContextMenuAcknowledgeAll()
        {

            // Acknowledge All needs both the acknowledge-all right and the acknowledge right. The
            // command object is created once, kept in the menu item's Tag and replaced only when
            // the Tag holds something else.
            if (Thread.CurrentPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAllAlarms) && Thread.CurrentPrincipal.IsInRole(RoleName.AllowedToAcknowledgeAlarms))
            {
                if (!(_toolStripMenuItemAcknowledgeAll.Tag is CustomCommand.AlarmAcknowledge.CommandAcknowledgeAll))
                {
                    _toolStripMenuItemAcknowledgeAll.Tag =
                        CustomCommand.CommandFactory.CreateAcknowledgeCommand<CustomCommand.AlarmAcknowledge.CommandAcknowledgeAll>(this);
                }
                _toolStripMenuItemAcknowledgeAll.Visible = true;
            }
            else
            {
                _toolStripMenuItemAcknowledgeAll.Visible = false;
            }
        }

        private void ConfigureContextMenuClearAll()
        {
            // Clear All follows the same rules, using the two clearing rights.
            if (Thread.CurrentPrincipal.IsInRole(RoleName.AllowedToClearAllAlarmAcknowledgements) && Thread.CurrentPrincipal.IsInRole(RoleName.AllowedToClearAlarmAcknowledgements))
            {
                if (!(_toolStripMenuItemClearAll.Tag is CustomCommand.AlarmAcknowledge.CommandClearAll))
                {
                    _toolStripMenuItemClearAll.Tag =
                        CustomCommand.CommandFactory.CreateAcknowledgeCommand<CustomCommand.AlarmAcknowledge.CommandClearAll>(this);
                }
                _toolStripMenuItemClearAll.Visible = true;
            }
            else
            {
                _toolStripMenuItemClearAll.Visible = false;
            }
        }
        //part of Reader SC-187063 fix
        public bool close = false;
        //part of Reader SC-187063 fix
        public const int WM_SYSCOMMAND = 0x0112;
        /// <summary>
        /// Standard Win32 values for the system-command message and its close command, compared in
        /// WndProc.
        /// </summary>
        public const int SC_CLOSE = 0xF060;


        /// <summary>
        /// Sets close when the user closes the window through the title-bar close button or the
        /// system menu, before the base handling starts the close; FormClosing uses the flag to
        /// tell these closes apart from closes started in other ways.
        /// </summary>
        protected override void WndProc(ref System.Windows.Forms.Message msg)
        {
            //lets call on the close if the user clicks the close button
            if (msg.Msg == WM_SYSCOMMAND)
            {
                // Test if the Close command was chosen from the 
                // System menu
                if ((int)msg.WParam == SC_CLOSE)
                {
                    // Clicked on the X or system close button
                    close = true;
                }
            }
            base.WndProc(ref msg);
        }

        //Reader SC-187063 fix
        private void AlarmAckTrans_FormClosing(object sender, FormClosingEventArgs e)
        {
            //close the window only if user permission is there

            if (this.close && !Thread.CurrentPrincipal.IsInRole(RoleName.AllowToCloseAlarmAckWindow))
            {
                // Only a user close by someone lacking the AllowToCloseAlarmAckWindow right is
                // refused. The flag is reset so the next attempt is checked again, and closes not
                // started by the user go ahead.
                System.Windows.Forms.MessageBox.Show(ResConstants.WarningAlarmAckUserPermission);
                this.close = false;
                e.Cancel = true;
            }

        }
    }
}
