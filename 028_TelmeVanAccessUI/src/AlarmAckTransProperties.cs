/*
 * Backs a Windows Forms properties dialog for the alarm acknowledgement transaction viewer. It
 * moves filter and column choices between checked list boxes and a persisted store keyed by fixed
 * strings. On load, outside the designer, the base settings are populated, the column captions are
 * added, and then every list's checked state is restored from the store. On OK, the five filter
 * lists and the column list are read back and saved under the same keys, and then the base class
 * writes its current state to the database. Load and save pair each key by literal string, so a
 * key renamed in one place and not the other breaks the round trip.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Holds the properties pertaining to the AlarmAck transactions viewer
    /// </summary>
    [Serializable]
    public class AlarmAckTransProperties
        : TransactionPropertiesBase
    {
        /// <summary>
        /// Label added to the settings tab in InitializeComponent and set to child index 0 last, so
        /// it sits in front of the rows and scroll-direction controls.
        /// </summary>
        private System.Windows.Forms.Label _lblNoAlarmAckSettings;
        /// <summary>
        /// Supplies help keywords and help strings for each control. Its HelpNamespace is set in
        /// the constructor because the instance only exists after InitializeComponent has run.
        /// </summary>
        private System.Windows.Forms.HelpProvider _helpProvider;

        /// <summary>
        /// Each _show field is only read, passed to LoadMemberBool beside its column key. The ones
        /// set to true here are device, priority, acknowledged by, acknowledged date and time,
        /// date, point and action.
        /// </summary>
        private bool _showDevice = true;
        private bool _showPriority = true;
        private bool _showAcknowledgedBy = true;
        private bool _showAcknowledgedDate = true;
        /// <summary>
        /// Paired with the AcknowledgedGMTTime column caption and the AlarmAckAcknowledgedGMTTime
        /// key.
        /// </summary>
        private bool _showAcknowledgedTime = true;
        private bool _showGmtTime;
        private bool _showRecordTime;
        private bool _showDate = true;
        private bool _showCardNumber;
        private bool _showCardHolder;
        private bool _showSite;
        private bool _showChannel;
        /// <summary>
        /// Paired with the Panel column caption and the AlarmAckPanel key.
        /// </summary>
        private bool _showController;
        private bool _showFloorNumber;
        private bool _showFloorName;
        /// <summary>
        /// Paired with the TransSource column caption and the AlarmAckPoint key.
        /// </summary>
        private bool _showPoint = true;
        private bool _showTransactionType;
        /// <summary>
        /// Paired with the TransCode column caption and the AlarmAckAction key.
        /// </summary>
        private bool _showAction = true;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Constructor
        /// for the self loaded instance
        /// of this class
        /// </summary>
        [Localizable(false)]
        public AlarmAckTransProperties()
        {
            // Must run first, because it creates _helpProvider and wires the Load handler. For a
            // UI culture named en-GB, the help path becomes StartupPath\en-GB\ followed by the
            // fixed file name.
            InitializeComponent();

            // Generate the help file pathname using the file 
            // specified plus the directory of this app.exe
            _helpProvider.HelpNamespace = string.Format(@"{0}\{1}\{2}",
                                                Application.StartupPath,
                                                System.Threading.Thread.CurrentThread.CurrentUICulture.Name,
                                                "EvroTec.chm");

        }
        /// <summary>
        /// Adds the columns list to the columns single checked listbox.
        /// Do NOT localize the checked listbox items.
        /// </summary>
        [Localizable(false)]
        private void CreateColumnsForColumnsTab()
        {
            // Any failure while adding is traced and rethrown, so it reaches the Load handler's
            // catch, which cancels and closes the dialog.
            try
            {
                // Device is the one caption taken from ResUI, and the load and save code must use
                // the same ResUI member to find it. Captions must be distinct, since lookups by
                // text stop at the first match.
                _CheckedListBoxColumns.Items.Add(ResUI.AlarmAckPropColumnDevice);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnPriority);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnAcknowledgedDate);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnAcknowledgedGMTTime);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnAcknowledgedBy);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnSite);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnChannel);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnPanel);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnDate);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnGMTTime);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnRecordTime);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnTransSource);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnFloorNumber);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnFloorName);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnTransType);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnTransCode);
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnCardNumber);
                // This order sets only the display order. Load and save find each item by its
                // caption, not by its position.
                _CheckedListBoxColumns.Items.Add(ResConstants.AlarmAckPropColumnCardHolder);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // A bare throw keeps the original stack trace for the caller's handler.
                throw;
            }
        }
        /// <summary>
        /// Create items in the check box gaving text name and a SettingObject properties.
        /// </summary>
        /// <param name="mapIdToSetting"></param>
        /// <param name="chkListBoxToAddTo"></param>
        private static void CreateItemsInCheckedListbox(Dictionary<int, SettingObject> mapIdToSetting, CheckedListBox chkListBoxToAddTo)
        {
            // Items appear in the order the dictionary yields its values. Each starts checked when
            // its Setting is true, and the list shows each object's ToString text.
            foreach (SettingObject member in mapIdToSetting.Values)
            {
                chkListBoxToAddTo.Items.Add(member, member.Setting);
            }
        }
        /// <summary>
        /// Adds the SettingObject properties from the checked items
        /// in the source checked listbox.
        /// </summary>
        /// <param name="chkListBoxToReadFrom">source</param>
        private static Dictionary<int, SettingObject> ReadItemsInCheckedListbox(CheckedListBox chkListBoxToReadFrom)
        {
            // Builds a fresh map of new SettingObject instances. The items held in the list are
            // not changed by this read.
            var mapIdToSetting = new Dictionary<int, SettingObject>();

            // Every item must be a SettingObject, because any other item type makes the cast in
            // the foreach throw InvalidCastException.
            foreach (SettingObject member in chkListBoxToReadFrom.Items)
            {
                // IndexOf returns the first equal item. With items A, B and C where only B is
                // ticked, the map holds A false, B true and C false.
                int index = chkListBoxToReadFrom.Items.IndexOf(member);

                var newSettingObject = new SettingObject(member)
                    {
                        Setting = chkListBoxToReadFrom.GetItemChecked(index)
                    };

                // Add throws ArgumentException if two items share an ID, which aborts the save
                // that called this method.
                mapIdToSetting.Add(newSettingObject.ID, newSettingObject);

            }

            return mapIdToSetting;
        }
        /// <summary>
        /// Load the source controls on the dialog from the
        /// persisted storage for auditing purposes
        /// </summary>
        [Localizable(false)]
        private void LoadControlsFromPersistedStore()
        {
            // A failure is traced and passed to the global exception handler. It is rethrown only
            // when Handle returns true; otherwise loading stops where it failed and the dialog
            // stays open.
            try
            {
                // Holds each filter map in turn before it is shown in its list.
                Dictionary<int, SettingObject> mapSettings = null;
                if (MapSourceTypeIdToSettings != null)
                {
                    // Each list reads its own store key together with the matching base-class map.
                    // SaveControlsToPersistedStore writes the same five keys.
                    mapSettings = LoadMemberSettings("AlarmAckSourceSettings", MapSourceTypeIdToSettings);
                }

                CreateItemsInCheckedListbox(mapSettings, _CheckedListBoxSources);

                // The same pattern follows for types, sites, channels and panels. The last three
                // use the Filtered maps from the base class.
                if (MapTransactionTypeIdToSettings != null)
                {
                    mapSettings = LoadMemberSettings("AlarmAckTypeSettings", MapTransactionTypeIdToSettings);
                }

                CreateItemsInCheckedListbox(mapSettings, _CheckedListBoxTypes);

                if (MapSiteIdToSettingsFiltered != null)
                {
                    mapSettings = LoadMemberSettings("AlarmAckSiteSettings", MapSiteIdToSettingsFiltered);
                }
                CreateItemsInCheckedListbox(mapSettings, _CheckedListBoxSites);

                if (MapChannelIdToSettingsFiltered != null)
                {
                    mapSettings = LoadMemberSettings("AlarmAckChannelSettings", MapChannelIdToSettingsFiltered);
                }
                CreateItemsInCheckedListbox(mapSettings, _CheckedListBoxChannels);

                if (MapControllerIdToSettingsFiltered != null)
                {
                    mapSettings = LoadMemberSettings("AlarmAckPanelSettings", MapControllerIdToSettingsFiltered);
                }
                CreateItemsInCheckedListbox(mapSettings, _CheckedListBoxPanels);

                // Each column is ticked from the stored value for its key, with the matching _show
                // field passed as the second argument. The caption must already be in
                // _CheckedListBoxColumns, which the Load handler ensures by calling
                // CreateColumnsForColumnsTab first.
                LoadColumnCheckboxCheckedValue(ResUI.AlarmAckPropColumnDevice,
                    LoadMemberBool("AlarmAckDevice", _showDevice));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnPriority,
                    LoadMemberBool("AlarmAckPriority", _showPriority));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnAcknowledgedDate,
                    LoadMemberBool("AlarmAckAcknowledgedDate", _showAcknowledgedDate));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnAcknowledgedGMTTime,
                    LoadMemberBool("AlarmAckAcknowledgedGMTTime", _showAcknowledgedTime));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnAcknowledgedBy,
                    LoadMemberBool("AlarmAckAcknowledgedBy", _showAcknowledgedBy));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnSite,
                    LoadMemberBool("AlarmAckSite", _showSite));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnChannel,
                    LoadMemberBool("AlarmAckChannel", _showChannel));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnPanel,
                    LoadMemberBool("AlarmAckPanel", _showController));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnDate,
                    LoadMemberBool("AlarmAckDate", _showDate));

                // This key has no AlarmAck prefix, and the record-time key below contains a space.
                // The save code matches both literally, so neither can be changed on one side
                // alone.
                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnGMTTime,
                    LoadMemberBool("GMT Time", _showGmtTime));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnRecordTime,
                    LoadMemberBool("AlarmAckRecord Time", _showRecordTime));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnTransSource,
                    LoadMemberBool("AlarmAckPoint", _showPoint));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnFloorNumber,
                    LoadMemberBool("AlarmAckFloorNumber", _showFloorNumber));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnFloorName,
                    LoadMemberBool("AlarmAckFloorName", _showFloorName));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnTransType,
                    LoadMemberBool("AlarmAckType", _showTransactionType));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnTransCode,
                    LoadMemberBool("AlarmAckAction", _showAction));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnCardNumber,
                    LoadMemberBool("AlarmAckCardNumber", _showCardNumber));

                LoadColumnCheckboxCheckedValue(ResConstants.AlarmAckPropColumnCardHolder,
                    LoadMemberBool("AlarmAckCardHolder", _showCardHolder));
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
        /// <summary>
        /// Save the source controls on the dialog to the
        /// persisted storage for auditing purposes
        /// </summary>
        [Localizable(false)]
        private void SaveControlsToPersistedStore()
        {
            // Reads the five filter lists first and then each column caption, writing them under
            // the keys that LoadControlsFromPersistedStore reads. Errors are traced and rethrown
            // only when the handler returns true.
            try
            {
                // Each map is rebuilt from the list's current ticks, so unticked items are saved
                // with Setting false rather than left out.
                Dictionary<int, SettingObject> mapIdToSettings = ReadItemsInCheckedListbox(_CheckedListBoxSources);

                SaveMemberSettings("AlarmAckSourceSettings", mapIdToSettings);

                mapIdToSettings = ReadItemsInCheckedListbox(_CheckedListBoxTypes);

                SaveMemberSettings("AlarmAckTypeSettings", mapIdToSettings);

                mapIdToSettings = ReadItemsInCheckedListbox(_CheckedListBoxSites);

                SaveMemberSettings("AlarmAckSiteSettings", mapIdToSettings);

                mapIdToSettings = ReadItemsInCheckedListbox(_CheckedListBoxChannels);

                SaveMemberSettings("AlarmAckChannelSettings", mapIdToSettings);

                mapIdToSettings = ReadItemsInCheckedListbox(_CheckedListBoxPanels);

                SaveMemberSettings("AlarmAckPanelSettings", mapIdToSettings);

                //read in columns checkboxes for persistence
                int indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResUI.AlarmAckPropColumnDevice);
                // IndexOf returns -1 for a caption that is not in the list, and GetItemChecked
                // then throws ArgumentOutOfRangeException, so the columns must be created before
                // saving.
                SaveMemberBool("AlarmAckDevice", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnPriority);
                SaveMemberBool("AlarmAckPriority", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnAcknowledgedDate);
                SaveMemberBool("AlarmAckAcknowledgedDate", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnAcknowledgedGMTTime);
                SaveMemberBool("AlarmAckAcknowledgedGMTTime", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnAcknowledgedBy);
                SaveMemberBool("AlarmAckAcknowledgedBy", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnSite);
                SaveMemberBool("AlarmAckSite", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnChannel);
                SaveMemberBool("AlarmAckChannel", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnPanel);
                SaveMemberBool("AlarmAckPanel", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnDate);
                SaveMemberBool("AlarmAckDate", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnGMTTime);
                // Same unprefixed key as the load side uses.
                SaveMemberBool("GMT Time", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnRecordTime);
                SaveMemberBool("AlarmAckRecord Time", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnTransSource);
                SaveMemberBool("AlarmAckPoint", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnFloorNumber);
                SaveMemberBool("AlarmAckFloorNumber", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnFloorName);
                SaveMemberBool("AlarmAckFloorName", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnTransType);
                SaveMemberBool("AlarmAckType", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnTransCode);
                SaveMemberBool("AlarmAckAction", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnCardNumber);
                SaveMemberBool("AlarmAckCardNumber", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

                indexToGetState = _CheckedListBoxColumns.Items.IndexOf(ResConstants.AlarmAckPropColumnCardHolder);
                // Last column saved. A new column needs an entry here, in
                // CreateColumnsForColumnsTab and in LoadControlsFromPersistedStore.
                SaveMemberBool("AlarmAckCardHolder", _CheckedListBoxColumns.GetItemChecked(indexToGetState));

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
        /// <summary>
        /// load in the data from the transaction history database
        /// and update all the controls
        /// </summary>
        private void AlarmAckTransProperties_Load(object sender, EventArgs e)
        {
            try
            {
                // Skipped in the designer so the form can open there without running the settings
                // and store code.
                if (!DesignMode)
                {
                    // The order matters. Settings are populated before the maps are read, and the
                    // column captions exist before their ticks are loaded.
                    PopulateSettings();
                    CreateColumnsForColumnsTab();
                    LoadControlsFromPersistedStore();

                    // Title and description are set last, so a failure above leaves them unset
                    // before the dialog closes.
                    this.Text = ResConstants.AlarmAckPropWindowName;
                    Description = ResConstants.AlarmAckPropWindowDescription;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // The handler's result is ignored here. The error is always shown, the result set
                // to Cancel and the form closed.
                AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertyLoad,
                    TelmeVan.Access.Common.Constant.HeaderLoadError,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
                DialogResult = DialogResult.Cancel;
                Close();
            }
        }
        /// <summary>
        /// Save properties upon okay
        /// to the persisted storage
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [Localizable(false)]
        protected override void HandleOKButtonClick(object sender, EventArgs e)
        {
            try
            {
                // Store writes happen before the database write, so if they throw,
                // SaveCurrentStateToDB does not run.
                SaveControlsToPersistedStore();
                SaveCurrentStateToDB();
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // The error is shown and handled but not rethrown, so the click handler returns
                // normally.
                MessageBox.Show("Description: " + ex.Message,
                    "Source: " + ex.Source,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The container is disposed only on an explicit Dispose, not from the finalizer. The
            // base call always runs.
            if (disposing)
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AlarmAckTransProperties));
            this._lblNoAlarmAckSettings = new System.Windows.Forms.Label();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._TabPageSettings.SuspendLayout();
            this._TabPageTypes.SuspendLayout();
            this._TabPageFilter.SuspendLayout();
            this._TabPageColumns.SuspendLayout();
            this._GroupBoxScrollDirection.SuspendLayout();
            this.SuspendLayout();
            // 
            // _LabelImage
            // 
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            this._helpProvider.SetHelpKeyword(this._LabelImage, ((string)(resources.GetObject("_LabelImage.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelImage, resources.GetString("_LabelImage.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelImage, resources.GetString("_LabelImage.ToolTip"));
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, ((string)(resources.GetObject("_LabelInstructions.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelInstructions, resources.GetString("_LabelInstructions.ToolTip"));
            // 
            // _LabelRows
            // 
            resources.ApplyResources(this._LabelRows, "_LabelRows");
            this._helpProvider.SetHelpKeyword(this._LabelRows, ((string)(resources.GetObject("_LabelRows.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelRows, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelRows.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelRows, resources.GetString("_LabelRows.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelRows, ((bool)(resources.GetObject("_LabelRows.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelRows, resources.GetString("_LabelRows.ToolTip"));
            // 
            // _LabelSources
            // 
            resources.ApplyResources(this._LabelSources, "_LabelSources");
            this._helpProvider.SetHelpKeyword(this._LabelSources, ((string)(resources.GetObject("_LabelSources.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelSources, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelSources.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelSources, resources.GetString("_LabelSources.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelSources, ((bool)(resources.GetObject("_LabelSources.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelSources, resources.GetString("_LabelSources.ToolTip"));
            // 
            // _LabelTypes
            // 
            resources.ApplyResources(this._LabelTypes, "_LabelTypes");
            this._helpProvider.SetHelpKeyword(this._LabelTypes, ((string)(resources.GetObject("_LabelTypes.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelTypes, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelTypes.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelTypes, resources.GetString("_LabelTypes.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelTypes, ((bool)(resources.GetObject("_LabelTypes.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelTypes, resources.GetString("_LabelTypes.ToolTip"));
            // 
            // _LabelSites
            // 
            resources.ApplyResources(this._LabelSites, "_LabelSites");
            this._helpProvider.SetHelpKeyword(this._LabelSites, ((string)(resources.GetObject("_LabelSites.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelSites, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelSites.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelSites, resources.GetString("_LabelSites.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelSites, ((bool)(resources.GetObject("_LabelSites.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelSites, resources.GetString("_LabelSites.ToolTip"));
            // 
            // _LabelChannels
            // 
            resources.ApplyResources(this._LabelChannels, "_LabelChannels");
            this._helpProvider.SetHelpKeyword(this._LabelChannels, ((string)(resources.GetObject("_LabelChannels.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelChannels, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelChannels.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelChannels, resources.GetString("_LabelChannels.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelChannels, ((bool)(resources.GetObject("_LabelChannels.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelChannels, resources.GetString("_LabelChannels.ToolTip"));
            // 
            // _LabelPanels
            // 
            resources.ApplyResources(this._LabelPanels, "_LabelPanels");
            this._helpProvider.SetHelpKeyword(this._LabelPanels, ((string)(resources.GetObject("_LabelPanels.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelPanels, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelPanels.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelPanels, resources.GetString("_LabelPanels.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelPanels, ((bool)(resources.GetObject("_LabelPanels.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelPanels, resources.GetString("_LabelPanels.ToolTip"));
            // 
            // _LabelColumns
            // 
            resources.ApplyResources(this._LabelColumns, "_LabelColumns");
            this._helpProvider.SetHelpKeyword(this._LabelColumns, ((string)(resources.GetObject("_LabelColumns.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._LabelColumns, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelColumns.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelColumns, resources.GetString("_LabelColumns.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelColumns, ((bool)(resources.GetObject("_LabelColumns.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelColumns, resources.GetString("_LabelColumns.ToolTip"));
            // 
            // _TabPageSettings
            // 
            resources.ApplyResources(this._TabPageSettings, "_TabPageSettings");
            this._TabPageSettings.Controls.Add(this._lblNoAlarmAckSettings);
            this._helpProvider.SetHelpKeyword(this._TabPageSettings, ((string)(resources.GetObject("_TabPageSettings.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._TabPageSettings, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageSettings.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabPageSettings, resources.GetString("_TabPageSettings.HelpString"));
            this._helpProvider.SetShowHelp(this._TabPageSettings, ((bool)(resources.GetObject("_TabPageSettings.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageSettings, resources.GetString("_TabPageSettings.ToolTip"));
            this._TabPageSettings.Controls.SetChildIndex(this._LabelRows, 0);
            this._TabPageSettings.Controls.SetChildIndex(this._GroupBoxScrollDirection, 0);
            this._TabPageSettings.Controls.SetChildIndex(this._MaskedTextBoxRows, 0);
            this._TabPageSettings.Controls.SetChildIndex(this._lblNoAlarmAckSettings, 0);
            // 
            // _TabPageTypes
            // 
            resources.ApplyResources(this._TabPageTypes, "_TabPageTypes");
            this._helpProvider.SetHelpKeyword(this._TabPageTypes, ((string)(resources.GetObject("_TabPageTypes.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._TabPageTypes, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageTypes.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabPageTypes, resources.GetString("_TabPageTypes.HelpString"));
            this._helpProvider.SetShowHelp(this._TabPageTypes, ((bool)(resources.GetObject("_TabPageTypes.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageTypes, resources.GetString("_TabPageTypes.ToolTip"));
            // 
            // _TabPageFilter
            // 
            resources.ApplyResources(this._TabPageFilter, "_TabPageFilter");
            this._helpProvider.SetHelpKeyword(this._TabPageFilter, ((string)(resources.GetObject("_TabPageFilter.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._TabPageFilter, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageFilter.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabPageFilter, resources.GetString("_TabPageFilter.HelpString"));
            this._helpProvider.SetShowHelp(this._TabPageFilter, ((bool)(resources.GetObject("_TabPageFilter.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageFilter, resources.GetString("_TabPageFilter.ToolTip"));
            // 
            // _TabPageColumns
            // 
            resources.ApplyResources(this._TabPageColumns, "_TabPageColumns");
            this._helpProvider.SetHelpKeyword(this._TabPageColumns, ((string)(resources.GetObject("_TabPageColumns.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._TabPageColumns, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageColumns.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabPageColumns, resources.GetString("_TabPageColumns.HelpString"));
            this._helpProvider.SetShowHelp(this._TabPageColumns, ((bool)(resources.GetObject("_TabPageColumns.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageColumns, resources.GetString("_TabPageColumns.ToolTip"));
            // 
            // _CheckedListBoxSources
            // 
            resources.ApplyResources(this._CheckedListBoxSources, "_CheckedListBoxSources");
            this._helpProvider.SetHelpKeyword(this._CheckedListBoxSources, ((string)(resources.GetObject("_CheckedListBoxSources.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._CheckedListBoxSources, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckedListBoxSources.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._CheckedListBoxSources, resources.GetString("_CheckedListBoxSources.HelpString"));
            this._helpProvider.SetShowHelp(this._CheckedListBoxSources, ((bool)(resources.GetObject("_CheckedListBoxSources.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckedListBoxSources, resources.GetString("_CheckedListBoxSources.ToolTip"));
            // 
            // _CheckedListBoxTypes
            // 
            resources.ApplyResources(this._CheckedListBoxTypes, "_CheckedListBoxTypes");
            this._helpProvider.SetHelpKeyword(this._CheckedListBoxTypes, ((string)(resources.GetObject("_CheckedListBoxTypes.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._CheckedListBoxTypes, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckedListBoxTypes.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._CheckedListBoxTypes, resources.GetString("_CheckedListBoxTypes.HelpString"));
            this._helpProvider.SetShowHelp(this._CheckedListBoxTypes, ((bool)(resources.GetObject("_CheckedListBoxTypes.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckedListBoxTypes, resources.GetString("_CheckedListBoxTypes.ToolTip"));
            // 
            // _CheckedListBoxSites
            // 
            resources.ApplyResources(this._CheckedListBoxSites, "_CheckedListBoxSites");
            this._helpProvider.SetHelpKeyword(this._CheckedListBoxSites, ((string)(resources.GetObject("_CheckedListBoxSites.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._CheckedListBoxSites, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckedListBoxSites.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._CheckedListBoxSites, resources.GetString("_CheckedListBoxSites.HelpString"));
            this._helpProvider.SetShowHelp(this._CheckedListBoxSites, ((bool)(resources.GetObject("_CheckedListBoxSites.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckedListBoxSites, resources.GetString("_CheckedListBoxSites.ToolTip"));
            // 
            // _CheckedListBoxChannels
            // 
            resources.ApplyResources(this._CheckedListBoxChannels, "_CheckedListBoxChannels");
            this._helpProvider.SetHelpKeyword(this._CheckedListBoxChannels, ((string)(resources.GetObject("_CheckedListBoxChannels.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._CheckedListBoxChannels, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckedListBoxChannels.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._CheckedListBoxChannels, resources.GetString("_CheckedListBoxChannels.HelpString"));
            this._helpProvider.SetShowHelp(this._CheckedListBoxChannels, ((bool)(resources.GetObject("_CheckedListBoxChannels.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckedListBoxChannels, resources.GetString("_CheckedListBoxChannels.ToolTip"));
            // 
            // _GroupBoxScrollDirection
            // 
            resources.ApplyResources(this._GroupBoxScrollDirection, "_GroupBoxScrollDirection");
            this._helpProvider.SetHelpKeyword(this._GroupBoxScrollDirection, ((string)(resources.GetObject("_GroupBoxScrollDirection.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._GroupBoxScrollDirection, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_GroupBoxScrollDirection.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._GroupBoxScrollDirection, resources.GetString("_GroupBoxScrollDirection.HelpString"));
            this._helpProvider.SetShowHelp(this._GroupBoxScrollDirection, ((bool)(resources.GetObject("_GroupBoxScrollDirection.ShowHelp"))));
            this._ToolTip.SetToolTip(this._GroupBoxScrollDirection, resources.GetString("_GroupBoxScrollDirection.ToolTip"));
            // 
            // _RadioButtonUp
            // 
            resources.ApplyResources(this._RadioButtonUp, "_RadioButtonUp");
            this._helpProvider.SetHelpKeyword(this._RadioButtonUp, ((string)(resources.GetObject("_RadioButtonUp.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._RadioButtonUp, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonUp.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonUp, resources.GetString("_RadioButtonUp.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonUp, ((bool)(resources.GetObject("_RadioButtonUp.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonUp, resources.GetString("_RadioButtonUp.ToolTip"));
            // 
            // _RadioButtonDown
            // 
            resources.ApplyResources(this._RadioButtonDown, "_RadioButtonDown");
            this._helpProvider.SetHelpKeyword(this._RadioButtonDown, ((string)(resources.GetObject("_RadioButtonDown.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._RadioButtonDown, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonDown.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonDown, resources.GetString("_RadioButtonDown.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonDown, ((bool)(resources.GetObject("_RadioButtonDown.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonDown, resources.GetString("_RadioButtonDown.ToolTip"));
            // 
            // _CheckedListBoxPanels
            // 
            resources.ApplyResources(this._CheckedListBoxPanels, "_CheckedListBoxPanels");
            this._helpProvider.SetHelpKeyword(this._CheckedListBoxPanels, ((string)(resources.GetObject("_CheckedListBoxPanels.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._CheckedListBoxPanels, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckedListBoxPanels.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._CheckedListBoxPanels, resources.GetString("_CheckedListBoxPanels.HelpString"));
            this._helpProvider.SetShowHelp(this._CheckedListBoxPanels, ((bool)(resources.GetObject("_CheckedListBoxPanels.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckedListBoxPanels, resources.GetString("_CheckedListBoxPanels.ToolTip"));
            // 
            // _MaskedTextBoxRows
            // 
            resources.ApplyResources(this._MaskedTextBoxRows, "_MaskedTextBoxRows");
            this._helpProvider.SetHelpKeyword(this._MaskedTextBoxRows, ((string)(resources.GetObject("_MaskedTextBoxRows.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._MaskedTextBoxRows, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_MaskedTextBoxRows.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._MaskedTextBoxRows, resources.GetString("_MaskedTextBoxRows.HelpString"));
            this._helpProvider.SetShowHelp(this._MaskedTextBoxRows, ((bool)(resources.GetObject("_MaskedTextBoxRows.ShowHelp"))));
            this._ToolTip.SetToolTip(this._MaskedTextBoxRows, resources.GetString("_MaskedTextBoxRows.ToolTip"));
            // 
            // _CheckedListBoxColumns
            // 
            resources.ApplyResources(this._CheckedListBoxColumns, "_CheckedListBoxColumns");
            this._helpProvider.SetHelpKeyword(this._CheckedListBoxColumns, ((string)(resources.GetObject("_CheckedListBoxColumns.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._CheckedListBoxColumns, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckedListBoxColumns.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._CheckedListBoxColumns, resources.GetString("_CheckedListBoxColumns.HelpString"));
            this._helpProvider.SetShowHelp(this._CheckedListBoxColumns, ((bool)(resources.GetObject("_CheckedListBoxColumns.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckedListBoxColumns, resources.GetString("_CheckedListBoxColumns.ToolTip"));
            // 
            // _CheckedListBoxEngageSites
            // 
            resources.ApplyResources(this._CheckedListBoxEngageSites, "_CheckedListBoxEngageSites");
            this._helpProvider.SetHelpKeyword(this._CheckedListBoxEngageSites, ((string)(resources.GetObject("_CheckedListBoxEngageSites.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._CheckedListBoxEngageSites, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckedListBoxEngageSites.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._CheckedListBoxEngageSites, resources.GetString("_CheckedListBoxEngageSites.HelpString"));
            this._helpProvider.SetShowHelp(this._CheckedListBoxEngageSites, ((bool)(resources.GetObject("_CheckedListBoxEngageSites.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckedListBoxEngageSites, resources.GetString("_CheckedListBoxEngageSites.ToolTip"));
            // 
            // lblNdeSites
            // 
            resources.ApplyResources(this.lblNdeSites, "lblNdeSites");
            this._helpProvider.SetHelpKeyword(this.lblNdeSites, ((string)(resources.GetObject("lblNdeSites.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this.lblNdeSites, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("lblNdeSites.HelpNavigator"))));
            this._helpProvider.SetHelpString(this.lblNdeSites, resources.GetString("lblNdeSites.HelpString"));
            this._helpProvider.SetShowHelp(this.lblNdeSites, ((bool)(resources.GetObject("lblNdeSites.ShowHelp"))));
            this._ToolTip.SetToolTip(this.lblNdeSites, resources.GetString("lblNdeSites.ToolTip"));
            // 
            // _CheckedListBoxGateways
            // 
            resources.ApplyResources(this._CheckedListBoxGateways, "_CheckedListBoxGateways");
            this._helpProvider.SetHelpKeyword(this._CheckedListBoxGateways, ((string)(resources.GetObject("_CheckedListBoxGateways.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._CheckedListBoxGateways, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckedListBoxGateways.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._CheckedListBoxGateways, resources.GetString("_CheckedListBoxGateways.HelpString"));
            this._helpProvider.SetShowHelp(this._CheckedListBoxGateways, ((bool)(resources.GetObject("_CheckedListBoxGateways.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckedListBoxGateways, resources.GetString("_CheckedListBoxGateways.ToolTip"));
            // 
            // lblGateways
            // 
            resources.ApplyResources(this.lblGateways, "lblGateways");
            this._helpProvider.SetHelpKeyword(this.lblGateways, ((string)(resources.GetObject("lblGateways.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this.lblGateways, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("lblGateways.HelpNavigator"))));
            this._helpProvider.SetHelpString(this.lblGateways, resources.GetString("lblGateways.HelpString"));
            this._helpProvider.SetShowHelp(this.lblGateways, ((bool)(resources.GetObject("lblGateways.ShowHelp"))));
            this._ToolTip.SetToolTip(this.lblGateways, resources.GetString("lblGateways.ToolTip"));
            // 
            // _lblNoAlarmAckSettings
            // 
            resources.ApplyResources(this._lblNoAlarmAckSettings, "_lblNoAlarmAckSettings");
            this._helpProvider.SetHelpKeyword(this._lblNoAlarmAckSettings, ((string)(resources.GetObject("_lblNoAlarmAckSettings.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._lblNoAlarmAckSettings, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_lblNoAlarmAckSettings.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._lblNoAlarmAckSettings, resources.GetString("_lblNoAlarmAckSettings.HelpString"));
            this._lblNoAlarmAckSettings.Name = "_lblNoAlarmAckSettings";
            this._helpProvider.SetShowHelp(this._lblNoAlarmAckSettings, ((bool)(resources.GetObject("_lblNoAlarmAckSettings.ShowHelp"))));
            this._ToolTip.SetToolTip(this._lblNoAlarmAckSettings, resources.GetString("_lblNoAlarmAckSettings.ToolTip"));
            // 
            // _helpProvider
            // 
            resources.ApplyResources(this._helpProvider, "_helpProvider");
            // 
            // AlarmAckTransProperties
            // 
            resources.ApplyResources(this, "$this");
            this._helpProvider.SetHelpKeyword(this, ((string)(resources.GetObject("$this.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this._helpProvider.SetHelpString(this, resources.GetString("$this.HelpString"));
            this.Name = "AlarmAckTransProperties";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.Load += new System.EventHandler(this.AlarmAckTransProperties_Load);
            this._TabPageSettings.ResumeLayout(false);
            this._TabPageSettings.PerformLayout();
            this._TabPageTypes.ResumeLayout(false);
            this._TabPageFilter.ResumeLayout(false);
            this._TabPageColumns.ResumeLayout(false);
            this._GroupBoxScrollDirection.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

    }
}
