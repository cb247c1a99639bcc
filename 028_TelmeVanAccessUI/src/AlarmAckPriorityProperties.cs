/*
 * Edits an alarm acknowledgement priority object in a WinForms properties page with three parts: a
 * priority level combo bound to a lookup table, flag checkboxes built at run time from a lookup
 * list, and a sound file picked from a server file cache and previewed in an embedded Windows
 * Media Player control. LoadControls fills the controls from the held object, and GetControls
 * writes them back into it. Each flag checkbox keeps its bit value in Tag, so GetPriorityFlags and
 * SetPriorityFlags convert between checkboxes and one integer by bitwise OR and AND.
 * ConfigureAskPriorityControls reruns on every checkbox change to enable or disable three
 * requirement flags. Sound index 0 is always the default entry; other entries are downloaded
 * locally before playback, and new files are copied locally, uploaded through WcfCache and then
 * reselected.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

using TelmeVan;
using TelmeVan.LookupTables;
using TelmeVan.WcfClient;
using Access = TelmeVan.Access;
using Common = TelmeVan.Common;
using BusinessObject = TelmeVan.BusinessObject;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    [Serializable]
    public class AlarmAckPriorityProperties : Access.Common.PropertiesBase
    {
        #region Fields

        /// <summary>
        /// The object being edited: LoadControls reads from it and GetControls writes the user's
        /// choices back into it.
        /// </summary>
        private AlarmAckPriority _alarmAckPriority = null;
        /// <summary>
        /// Compared against the media duration in seconds; longer files are not refused, only
        /// confirmed by the user.
        /// </summary>
        private const double MaximumSoundDuration = 10; //In seconds
        /// <summary>
        /// Unscaled vertical distance between the generated flag checkboxes.
        /// </summary>
        private const int SPACING = 20; 

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label _lblPriorityLevel;
        private System.Windows.Forms.ComboBox _comboPriorityLevels;
        private System.Windows.Forms.GroupBox _grpFlags;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private System.Windows.Forms.TabPage _tabSounds;
        private System.Windows.Forms.Button _btnControl;
        private System.Windows.Forms.ComboBox _comboSoundFiles;
        private System.Windows.Forms.Label _lSelectSoundFile;
        /// <summary>
        /// Used both for preview playback and, in SoundFileDuration, for probing a file's length by
        /// swapping its URL for a moment.
        /// </summary>
        private AxWMPLib.AxWindowsMediaPlayer _axWindowsMediaPlayer;
        private System.Windows.Forms.Button btnSelectSound;
        #endregion

        public AlarmAckPriority AlarmAcknowledgementPriorityLevel
        {
            get { return _alarmAckPriority; }
            set { _alarmAckPriority = value; }
        }

        #region Constructor
        [Localizable(false)]
        public AlarmAckPriorityProperties(AlarmAckPriority priorityObject)
        {
            // InitializeComponent creates the ActiveX media player, so a COMException here is
            // rethrown as MissingFeatureException with the original as inner exception.
            try
            {
                InitializeComponent();
            }
            catch (COMException ex)
            {
                throw new TelmeVan.Access.Common.Exceptions.MissingFeatureException(ResUI.MissingFeatureAlarmAckPriority, ex);
            }

            // The base class works through _AccessObject, and this class through
            // _alarmAckPriority; both are set from the same argument.
            _AccessObject = priorityObject;
            AlarmAcknowledgementPriorityLevel = priorityObject;
            // Display static Help provider from the main executable's path
            helpProvider1.HelpNamespace = Application.StartupPath + @"\" + "IDentiHelp.chm";
        }

        [Localizable(false)]
        public AlarmAckPriorityProperties(AlarmAckPriority priorityObject, bool isEditMode)
            : this(priorityObject)
        {
            IsEditMode = isEditMode;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Adds one checkbox per lookup entry, sorted by Name, stacked down from y = 19 scaled.
        /// With _scalingFactor 1.5 the boxes sit at y = 28, 58, 88, since the step is (int)(20 *
        /// 1.5) = 30. The entry ID goes into Tag, and the other flag methods unbox it as int and
        /// use it as the bit value.
        /// </summary>
        private void LoadPriorityFlagCheckboxes(IDNameDescriptionLookupTable[] dtPriorityFlags)
        {
            int pos = (int)(19 * _scalingFactor);

            List<IDNameDescriptionLookupTable> lookupFlags = dtPriorityFlags.OrderBy(pf => pf.Name).ToList();
            foreach(var priorityFlag in lookupFlags)
            {
                CheckBox checkBox = new CheckBox();
                _grpFlags.Controls.Add(checkBox);

                checkBox.Tag = priorityFlag.ID;
                checkBox.Text = priorityFlag.Name;
                checkBox.AutoSize = true;
                checkBox.Location = new System.Drawing.Point((int)(8 * _scalingFactor), pos);
                // Any check change can alter the enabling rule, so it is re-evaluated each time.
                checkBox.CheckedChanged += (sender, e) => {
                    ConfigureAskPriorityControls();
                };
                _ToolTip.SetToolTip(checkBox, priorityFlag.Description);
                pos += (int)(SPACING * _scalingFactor);
            }
            // All boxes are unchecked here, so this enables the requirement flags; the later
            // SetPriorityFlags call fires CheckedChanged and applies the rule again.
            ConfigureAskPriorityControls();
        }

        /// <summary>
        /// If both "acknowledge all" and "clear all" are set, or both one-step acknowledge and
        /// one-step clear, the notes and username/password requirements are disabled; otherwise
        /// they are enabled. Disabling leaves their Checked state unchanged, and GetPriorityFlags
        /// reads Checked, so a disabled but checked box still contributes its bit.
        /// </summary>
        private void ConfigureAskPriorityControls()
        {
            AskPriorityFlags flags = (AskPriorityFlags)GetPriorityFlags();
            if((flags.HasFlag(AskPriorityFlags.Allow_Acknowledge_All) && flags.HasFlag(AskPriorityFlags.Allow_Clear_All)) ||
                (flags.HasFlag(AskPriorityFlags.Allow_One_Step_Acknowledge) && flags.HasFlag(AskPriorityFlags.Allow_One_Step_Clear)))
            {
                SetPriorityCtrlEnabled(AskPriorityFlags.Require_Notes, false);
                SetPriorityCtrlEnabled(AskPriorityFlags.Require_Username_And_Password_To_Acknowledge, false);
                SetPriorityCtrlEnabled(AskPriorityFlags.Require_Username_And_Password_To_Clear, false);
            }
            else
            {
                SetPriorityCtrlEnabled(AskPriorityFlags.Require_Notes, true);
                SetPriorityCtrlEnabled(AskPriorityFlags.Require_Username_And_Password_To_Acknowledge, true);
                SetPriorityCtrlEnabled(AskPriorityFlags.Require_Username_And_Password_To_Clear, true);
            }
        }

        /// <summary>
        /// Finds the first checkbox whose Tag equals the flag's integer value and stops there; if
        /// no checkbox carries that value, nothing changes.
        /// </summary>
        private void SetPriorityCtrlEnabled(AskPriorityFlags flag, bool isEnable)
        {
            foreach (Control control in _grpFlags.Controls)
            {
                if (control is CheckBox)
                {
                    CheckBox checkBox = (CheckBox)control;
                    if((int)checkBox.Tag == (int)flag)
                    {
                        checkBox.Enabled = isEnable;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Checks each box whose Tag shares any bit with the stored value. For example, 5 (binary
        /// 101) checks the boxes tagged 1 and 4 and clears the box tagged 2.
        /// </summary>
        private void SetPriorityFlags(int nPriorityFlags)
        {
            foreach (Control control in _grpFlags.Controls)
            {
                // An exact type match, so only plain CheckBox instances in the group are touched.
                if (control.GetType() == typeof(CheckBox))
                {
                    CheckBox checkBox = (CheckBox)control;
                    int flag = (int)checkBox.Tag;

                    if ((nPriorityFlags & flag) > 0)
                    {
                        checkBox.Checked = true;
                    }
                    else
                    {
                        checkBox.Checked = false;
                    }
                }
            }
        }

        /// <summary>
        /// ORs together the Tags of the checked boxes, giving 0 when none are checked. Boxes tagged
        /// 1 and 4 give 5, the inverse of SetPriorityFlags.
        /// </summary>
        private int GetPriorityFlags()
        {
            int nReturn = 0;
            foreach (Control control in _grpFlags.Controls)
            {
                if (control.GetType() == typeof(CheckBox))
                {
                    CheckBox checkBox = (CheckBox)control;
                    if (checkBox.Checked)
                    {
                        int flag = (int)checkBox.Tag;
                        nReturn = nReturn | flag;
                    }
                }
            }

            return nReturn;
        }

        /// <summary>
        /// Loads the file into the player only to read currentMedia.duration in seconds, then puts
        /// the previous URL back so the preview selection is kept.
        /// </summary>
        private double SoundFileDuration(string sourceFile)
        {
            double duration = 0;

            this.Cursor = Cursors.WaitCursor;
            string oldUrl = _axWindowsMediaPlayer.URL;
            _axWindowsMediaPlayer.URL = sourceFile;
            duration = _axWindowsMediaPlayer.currentMedia.duration; //Length in seconds
            _axWindowsMediaPlayer.URL = oldUrl;
            this.Cursor = Cursors.Default;

            return duration;
        }

        /// <summary>
        /// Strictly greater than 10 seconds, so a file of exactly 10 seconds passes without a
        /// prompt.
        /// </summary>
        private bool ExceedsDuration(string sourceFile)
        {
            return SoundFileDuration(sourceFile) > AlarmAckPriorityProperties.MaximumSoundDuration;
        }

        /// <summary>
        /// Rebuilds the sound list from the server cache. Any exception goes to the application
        /// exception handler, and the client is closed and the cursor reset in finally.
        /// </summary>
        private void RefreshCachedFilelist()
        {
            this.Cursor = Cursors.WaitCursor;
            var client = new WcfCache();
            try
            {
                var filelist = client.Files(Common.DataContracts.IDFileType.Sounds);
                // Captured before Clear, which drops the current text, so the selection can be
                // restored afterwards.
                string current = _comboSoundFiles.Text;
                _comboSoundFiles.Items.Clear();
                // Index 0 is the default sound; GetControls and the selection handler treat it as
                // "no file".
                _comboSoundFiles.Items.Add(ResUI._Use_Default_Sound);

                foreach (var f in filelist)
                {
                    _comboSoundFiles.Items.Add(f.Filename);
                }

                // Restores the previous choice only if that file is still in the refreshed list.
                if (_comboSoundFiles.Items.Contains(current))
                {
                    _comboSoundFiles.Text = current;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
            finally
            {
                client.Close();
                this.Cursor = Cursors.Default;
            }
        }

        #endregion

        #region Overrides

        /// <summary>
        /// Order matters: the checkboxes must exist before SetPriorityFlags, and the file list must
        /// be loaded before the stored SoundFile is looked up in it.
        /// </summary>
        protected override void LoadControls()
        {
            if (DesignMode == false)
            {
                this.SuspendLayout();

                base.LoadControls();

                DataTable dtPriorityLevels = null;
                // The lookup is queried with the current level ID. Convert.ToInt16 throws
                // OverflowException if the ID does not fit a 16-bit integer; -1 converts without
                // error.
                dtPriorityLevels = Lookup.GetDataTableLookup("ID_PriorityLevelLookup", "@PriorityLevel_ID", Convert.ToInt16(_alarmAckPriority.PriorityLevelID));
                _comboPriorityLevels.DisplayMember = "Name";
                _comboPriorityLevels.ValueMember = "PriorityLevel_ID";
                _comboPriorityLevels.DataSource = dtPriorityLevels.DefaultView;

                // An empty table leaves nothing to choose, so the combo shows NoneDefined and is
                // disabled.
                if (dtPriorityLevels.Rows.Count == 0)
                {
                    _comboPriorityLevels.Text = ResConstants.NoneDefined;
                    _comboPriorityLevels.Enabled = false;
                }

                var alarmAckPriorityLookupFlags = LookupTable.AlarmAckPriorityFlag;
                LoadPriorityFlagCheckboxes(alarmAckPriorityLookupFlags);
                RefreshCachedFilelist();
                Name = _alarmAckPriority.Name;
                _TextBoxDescription.Text = _alarmAckPriority.Description;
                try
                {
                    // -1 means no level is set, so the first row is chosen.
                    if(_alarmAckPriority.PriorityLevelID == -1)
                    {
                        _comboPriorityLevels.SelectedIndex = 0;
                    }
                    else
                    {
                        _comboPriorityLevels.SelectedValue = _alarmAckPriority.PriorityLevelID;
                    }
                }
                catch
                {
                    // Setting SelectedIndex to 0 on an empty list throws, so a disabled (empty)
                    // combo is cleared to -1 instead.
                    if (_comboPriorityLevels.Enabled)
                        _comboPriorityLevels.SelectedIndex = 0;
                    else
                        _comboPriorityLevels.SelectedIndex = -1; //Nothing
                }

                // Checking boxes here fires CheckedChanged, which reapplies the enabling rule for
                // the saved combination.
                SetPriorityFlags(_alarmAckPriority.PriorityFlags);

                if (string.IsNullOrEmpty(_alarmAckPriority.SoundFile))
                {
                    _comboSoundFiles.SelectedIndex = 0;
                }
                else
                {
                    // IndexOf returns -1 when the saved file is not in the cache list, which
                    // leaves no entry selected.
                    _comboSoundFiles.SelectedIndex = _comboSoundFiles.Items.IndexOf(_alarmAckPriority.SoundFile);
                }

                this.ResumeLayout();
            }
        }

        /// <summary>
        /// Convert.ToInt32 turns a null SelectedValue into 0, so a combo with no selection stores
        /// level 0.
        /// </summary>
        protected override void GetControls()
        {
            _alarmAckPriority.Name = _TextBoxName.Text;
            _alarmAckPriority.Description = _TextBoxDescription.Text;
            _alarmAckPriority.PriorityLevelID = Convert.ToInt32(_comboPriorityLevels.SelectedValue);
            _alarmAckPriority.PriorityFlags = GetPriorityFlags();
            // Index 0 (default) and -1 (nothing selected) both store an empty SoundFile.
            if(_comboSoundFiles.SelectedIndex > 0)
            {
                _alarmAckPriority.SoundFile = _comboSoundFiles.Text;
            }
            else
            {
                _alarmAckPriority.SoundFile = string.Empty;
            }
        }
        #endregion

        /// <summary>
        /// Lets the user add a sound. Files over 10 seconds need confirmation. A name already in
        /// the cache is refused. Otherwise the file is copied into the local sound folder,
        /// uploaded, and selected after a list refresh.
        /// </summary>
        private void btnSelectSound_Click(object sender, EventArgs e)
        {
            OpenFileDialog d = new OpenFileDialog()
                {
                    Filter = ResUI.wave_files____wav____wav_mp3_files____mp3____mp3_wma_files____wma____wma,
                    DefaultExt = "*.wav",
                    Title = ResUI.Select_Sound_File_To_Add,
                    Multiselect = false
                };

            if (d.ShowDialog().Equals(DialogResult.OK))
            {
                string filepath = d.FileName;
                bool useFile = true;

                if (ExceedsDuration(filepath))
                {
                    // Button2 makes "No" the default, so pressing Enter rejects the long file.
                    useFile = MessageBox.Show(ResUI.This_file_exceeds_the_maximum_recommended_duration_of_10_seconds_
                        , ResUI.Use_Extended_Length_Audio_File_
                        , MessageBoxButtons.YesNo
                        , MessageBoxIcon.Question
                        , MessageBoxDefaultButton.Button2) == DialogResult.Yes;
                }

                if (useFile)
                {
                    FileInfo file = new FileInfo(filepath);

                    var client = new WcfCache();

                    this.Cursor = Cursors.WaitCursor;

                    try
                    {
                        if (client.FileExists(file.Name, Common.DataContracts.IDFileType.Sounds) == false)
                        {
                            // The folder setting and file name are joined directly, so the setting
                            // must end with a path separator; the same holds for the local path in
                            // the selection handler.
                            string destination = AppContext.One.Settings.SoundFilesPath + new FileInfo(filepath).Name;
                            if (File.Exists(destination))
                            {
                                // File.Copy without an overwrite flag throws when the target
                                // exists, so an older local copy is removed first.
                                File.Delete(destination);
                            }

                            File.Copy(filepath, destination);

                            // The list is refreshed and the new file selected only when the upload
                            // reports success; the local copy stays either way.
                            if (Common.FileDownload.FileDownloader.Upload(filepath, Common.DataContracts.IDFileType.Sounds, client))
                            {
                                RefreshCachedFilelist();

                                if (_comboSoundFiles.Items.Contains(new FileInfo(filepath).Name))
                                {
                                    _comboSoundFiles.Text = new FileInfo(filepath).Name;
                                }
                            }
                            // Ensure we can play it
                            _axWindowsMediaPlayer.URL = filepath;
                        }
                        else
                        {
                            // The wait cursor is reset before the modal message, because finally
                            // runs only after the box closes.
                            this.Cursor = Cursors.Default;
                            MessageBox.Show(ResUI.A_file_with_this_name_already_exists_in_the_cache
                                            , ResUI.Cannot_Upload_Duplicate_File
                                            , MessageBoxButtons.OK
                                            , MessageBoxIcon.Error);
                        }
                    }
                    catch (Exception ex)
                    {
                        AppContext.One.ExHandler.Handle(ex);
                    }
                    finally
                    {
                        client.Close();
                        this.Cursor = Cursors.Default;
                    }

                }
            }
        }

        /// <summary>
        /// Wired to the priority combo's KeyPress, so typing cannot change its text and a level can
        /// be chosen only from the list.
        /// </summary>
        private void PreventKeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = true;
        }

        /// <summary>
        /// Shows the selected row's Description column as the combo's tooltip; skipped when nothing
        /// is selected.
        /// </summary>
        private void _comboPriorityLevels_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_comboPriorityLevels.SelectedIndex != -1)
            {
                DataRowView view = (DataRowView)_comboPriorityLevels.SelectedItem;
                _ToolTip.SetToolTip(_comboPriorityLevels, view["Description"].ToString());
            }
        }

        /// <summary>
        /// Reloads the sound list each time the Sounds tab is opened.
        /// </summary>
        private void _TabControlProperties_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_TabControlProperties.SelectedTab == _tabSounds)
            {
                //Update files incase we're loading sounds during editing.
                RefreshCachedFilelist();
            }
        }

        [Localizable(false)]
        private void _comboSoundFiles_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Runs on user selection and also when LoadControls or a refresh sets the selection. A
            // non-default entry is downloaded if it is not yet in the local folder, then loaded
            // into the player and the play button is enabled; the default entry disables the
            // button.
            this.Cursor = Cursors.WaitCursor;
            var client = new WcfCache();

            try
            {
                string filename = _comboSoundFiles.Text;
                string localpath = string.Format("{0}{1}", AppContext.One.Settings.SoundFilesPath, filename);

                if (_comboSoundFiles.SelectedIndex != 0)
                {
                    if (File.Exists(localpath) == false)
                    {
                        var fileInfo = new Common.FileDownload.DownloadFileInfo(filename, localpath);

                        Common.FileDownload.FileDownloader.Download(fileInfo, Common.DataContracts.IDFileType.Sounds, client);
                    }
                    _axWindowsMediaPlayer.URL = localpath;
                    _btnControl.Enabled = true;
                }
                else
                {
                    _btnControl.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
            finally
            {
                client.Close();
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Stops preview playback and disposes the player when OK is clicked.
        /// </summary>
        private void _ButtonOK_Click(object sender, EventArgs e)
        {
            _axWindowsMediaPlayer.Ctlcontrols.stop();
            _axWindowsMediaPlayer.Dispose();
        }

        private void _btnControl_Click(object sender, EventArgs e)
        {
            // One button toggles between play and stop, based on the player's current state.
            if (_axWindowsMediaPlayer.playState == WMPLib.WMPPlayState.wmppsPlaying)
            {
                _axWindowsMediaPlayer.Ctlcontrols.stop();
            }
            else
            {
                _axWindowsMediaPlayer.Ctlcontrols.play();
            }
        }

        /// <summary>
        /// Keeps the button caption in step with the player: "Stop" while playing, "Play" in every
        /// other state.
        /// </summary>
        private void _axWindowsMediaPlayer_PlayStateChange_1(object sender, AxWMPLib._WMPOCXEvents_PlayStateChangeEvent e)
        {
            if (_axWindowsMediaPlayer.playState == WMPLib.WMPPlayState.wmppsPlaying)
            {
                _btnControl.Text = ResUI.Stop;
            }
            else
            {
                _btnControl.Text = ResUI.Play;
            }
        }

        #region Designer

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Adds the Sounds tab to the base tab control, places the priority and flag controls on
        /// the main tab, restores the media player's ActiveX state from resources and wires the
        /// event handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AlarmAckPriorityProperties));
            this._lblPriorityLevel = new System.Windows.Forms.Label();
            this._comboPriorityLevels = new System.Windows.Forms.ComboBox();
            this._grpFlags = new System.Windows.Forms.GroupBox();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._tabSounds = new System.Windows.Forms.TabPage();
            this._btnControl = new System.Windows.Forms.Button();
            this._comboSoundFiles = new System.Windows.Forms.ComboBox();
            this._lSelectSoundFile = new System.Windows.Forms.Label();
            this._axWindowsMediaPlayer = new AxWMPLib.AxWindowsMediaPlayer();
            this.btnSelectSound = new System.Windows.Forms.Button();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this._tabSounds.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._axWindowsMediaPlayer)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._TabControlProperties.Controls.Add(this._tabSounds);
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            this._TabControlProperties.SelectedIndexChanged += new System.EventHandler(this._TabControlProperties_SelectedIndexChanged);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPagePermissions, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabSounds, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._comboPriorityLevels);
            this._TabPageMain.Controls.Add(this._lblPriorityLevel);
            this._TabPageMain.Controls.Add(this._grpFlags);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._grpFlags, 0);
            this._TabPageMain.Controls.SetChildIndex(this._lblPriorityLevel, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboPriorityLevels, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            // 
            // _TextBoxDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            // 
            // _TextBoxName
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            // 
            // _LabelImage
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            // 
            // _LabelInstructions
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _ButtonCancel
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            this._ButtonOK.Click += new System.EventHandler(this._ButtonOK_Click);
            // 
            // _LabelDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _checkSetDefault
            // 
            resources.ApplyResources(this._checkSetDefault, "_checkSetDefault");
            // 
            // _lblPriorityLevel
            // 
            resources.ApplyResources(this._lblPriorityLevel, "_lblPriorityLevel");
            this.helpProvider1.SetHelpKeyword(this._lblPriorityLevel, resources.GetString("_lblPriorityLevel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._lblPriorityLevel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_lblPriorityLevel.HelpNavigator"))));
            this._lblPriorityLevel.Name = "_lblPriorityLevel";
            this.helpProvider1.SetShowHelp(this._lblPriorityLevel, ((bool)(resources.GetObject("_lblPriorityLevel.ShowHelp"))));
            // 
            // _comboPriorityLevels
            // 
            this._comboPriorityLevels.FormattingEnabled = true;
            this.helpProvider1.SetHelpKeyword(this._comboPriorityLevels, resources.GetString("_comboPriorityLevels.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._comboPriorityLevels, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboPriorityLevels.HelpNavigator"))));
            resources.ApplyResources(this._comboPriorityLevels, "_comboPriorityLevels");
            this._comboPriorityLevels.Name = "_comboPriorityLevels";
            this.helpProvider1.SetShowHelp(this._comboPriorityLevels, ((bool)(resources.GetObject("_comboPriorityLevels.ShowHelp"))));
            this._comboPriorityLevels.SelectedIndexChanged += new System.EventHandler(this._comboPriorityLevels_SelectedIndexChanged);
            this._comboPriorityLevels.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.PreventKeyPress);
            // 
            // _grpFlags
            // 
            this.helpProvider1.SetHelpKeyword(this._grpFlags, resources.GetString("_grpFlags.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._grpFlags, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_grpFlags.HelpNavigator"))));
            resources.ApplyResources(this._grpFlags, "_grpFlags");
            this._grpFlags.Name = "_grpFlags";
            this.helpProvider1.SetShowHelp(this._grpFlags, ((bool)(resources.GetObject("_grpFlags.ShowHelp"))));
            this._grpFlags.TabStop = false;
            // 
            // _tabSounds
            // 
            this._tabSounds.Controls.Add(this._btnControl);
            this._tabSounds.Controls.Add(this._comboSoundFiles);
            this._tabSounds.Controls.Add(this._lSelectSoundFile);
            this._tabSounds.Controls.Add(this._axWindowsMediaPlayer);
            this._tabSounds.Controls.Add(this.btnSelectSound);
            resources.ApplyResources(this._tabSounds, "_tabSounds");
            this._tabSounds.Name = "_tabSounds";
            this.helpProvider1.SetShowHelp(this._tabSounds, ((bool)(resources.GetObject("_tabSounds.ShowHelp"))));
            this._tabSounds.UseVisualStyleBackColor = true;
            // 
            // _btnControl
            // 
            resources.ApplyResources(this._btnControl, "_btnControl");
            this._btnControl.Name = "_btnControl";
            this.helpProvider1.SetShowHelp(this._btnControl, ((bool)(resources.GetObject("_btnControl.ShowHelp"))));
            this._btnControl.UseVisualStyleBackColor = true;
            this._btnControl.Click += new System.EventHandler(this._btnControl_Click);
            // 
            // _comboSoundFiles
            // 
            this._comboSoundFiles.FormattingEnabled = true;
            resources.ApplyResources(this._comboSoundFiles, "_comboSoundFiles");
            this._comboSoundFiles.Name = "_comboSoundFiles";
            this.helpProvider1.SetShowHelp(this._comboSoundFiles, ((bool)(resources.GetObject("_comboSoundFiles.ShowHelp"))));
            this._comboSoundFiles.SelectedIndexChanged += new System.EventHandler(this._comboSoundFiles_SelectedIndexChanged);
            // 
            // _lSelectSoundFile
            // 
            resources.ApplyResources(this._lSelectSoundFile, "_lSelectSoundFile");
            this._lSelectSoundFile.Name = "_lSelectSoundFile";
            this.helpProvider1.SetShowHelp(this._lSelectSoundFile, ((bool)(resources.GetObject("_lSelectSoundFile.ShowHelp"))));
            // 
            // _axWindowsMediaPlayer
            // 
            resources.ApplyResources(this._axWindowsMediaPlayer, "_axWindowsMediaPlayer");
            this._axWindowsMediaPlayer.Name = "_axWindowsMediaPlayer";
            this._axWindowsMediaPlayer.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("_axWindowsMediaPlayer.OcxState")));
            this.helpProvider1.SetShowHelp(this._axWindowsMediaPlayer, ((bool)(resources.GetObject("_axWindowsMediaPlayer.ShowHelp"))));
            this._axWindowsMediaPlayer.PlayStateChange += new AxWMPLib._WMPOCXEvents_PlayStateChangeEventHandler(this._axWindowsMediaPlayer_PlayStateChange_1);
            // 
            // btnSelectSound
            // 
            this.btnSelectSound.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.btnSelectSound, "btnSelectSound");
            this.btnSelectSound.Name = "btnSelectSound";
            this.helpProvider1.SetShowHelp(this.btnSelectSound, ((bool)(resources.GetObject("btnSelectSound.ShowHelp"))));
            this.btnSelectSound.UseVisualStyleBackColor = false;
            this.btnSelectSound.Click += new System.EventHandler(this.btnSelectSound_Click);
            // 
            // AlarmAckPriorityProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "AlarmAckPriorityProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this._tabSounds.ResumeLayout(false);
            this._tabSounds.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._axWindowsMediaPlayer)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
