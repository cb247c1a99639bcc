/*
 * Loads one EngageLock's settings into a tabbed properties dialog, lets the user edit them, and
 * writes every control back onto the same lock object. LoadControls first hides tabs and controls
 * according to the device kind (RMRU-like, CTE-like, linked online locks). It then fills the main
 * settings, the holiday and auto-unlock checked lists, the card format check boxes and the
 * access-group grid. GetControls reads the controls back into the lock. Holiday and auto-unlock
 * selections are capped at 32 and 8, both in ItemCheck handlers and in validators, and card
 * formats travel as a bit flag in which the config-card bit excludes the rest. Several handlers
 * detach and reattach themselves while setting values, so changes made in code do not re-trigger
 * them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.PropertiesDialogs;
using TelmeVan.BusinessObject;
using TelmeVan.Common.Security;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Nde;
using TelmeVan.WcfClient.CornwallService;
using static TelmeVan.Sydero.SyderoHelpers;

using ConfigCard = TelmeVan.Sydero.ConfigCard;

namespace TelmeVan.AccessUI
{
	using Resources = TelmeVan.AccessUI.Properties.Resources;
	/// <summary>
	/// Builds on PropertiesBase, using its tab control, main tab, OK/Cancel buttons, _AccessObject
	/// and IsEditMode, and overrides its LoadControls, GetControls and SelectTabInError hooks.
	/// </summary>
	internal class NdeLockProperties : PropertiesBase
	{
		/// <summary>
		/// Replaces the designer's relock maximum of 30 only for LinkedSchlageControl locks;
		/// SetValuesForDeadbolts applies it in the constructor.
		/// </summary>
		private const int MaxDeadboltRelockDelay = 60;
		/// <summary>
		/// Sentinel entry placed first in every time-zone combo cell and used as each cell's
		/// starting value; rows still showing it are left out of the assignment dictionary.
		/// </summary>
		private const string Unassigned = "<NONE ASSIGNED>";
		/// <summary>
		/// Same object as _AccessObject; LoadControls only reads it and GetControls writes every
		/// edited property back onto it.
		/// </summary>
		private readonly EngageLock _engageLock;
		private TabPage _tabPageHolidaySchedule;
		private TabPage _tabPageCardFormat;
		private GroupBox _groupBoxSmartCardFormats;
		private GroupBox _groupBoxProxFormats;
		private GroupBox _groupBoxAutoUnlock;
		private GroupBox _groupBoxHolidays;
		private Button _buttonUnCheckAllAutoUnlocks;
		private Button _buttonCheckAllAutoUnlocks;
		private CheckedListBox _checkedListBoxAutoUnlocks;
		private Button _buttonUnCheckAllHolidays;
		private Button _buttonCheckAllHolidays;
		private CheckedListBox _checkedListBoxHolidays;
		private GroupBox _groupBoxGe;
		private CheckBox _checkBoxCardFormatGeCasi;
		private CheckBox _checkBoxCardFormatAwid;
		private CheckBox _checkBoxCardFormatSchageHid;
		private CheckBox _checkBoxCardFormat14443SecureMifare;
		private CheckBox _checkBoxCardFormat14443UidCsn;
		private CheckBox _checkBoxCardFormatIClass40BitUidCsn;
		private CheckBox _checkBoxCardFormat15693UidCsn;
		private CheckBox _checkBoxCardFormat14443Ev1Noc;
		private GroupBox _groupBoxAdditionalSettings;
		private GroupBox _groupBoxRelockProperties;
		private CheckBox _checkBoxBeeper;
		private CheckBox _checkBoxFirstCardUnlock;
		private Label _labelAdaDelay;
		private Label _labelRelockDelay;
		private Label _labelHeldOpenDelay;
		private ComboBox _comboBoxBatteryFailureMode;
		private Label _labelBatteryFailure;
		private NumericUpDown _numericAdaDelay;
		private NumericUpDown _numericRelockDelay;
		private NumericUpDown _numericHeldOpenDelay;
		private TextBox _textBoxDeviceId;
		private Label _labelDeviceId;
		private CustomValidator _customValidatorDeviceId;
		/// <summary>
		/// Borderless text box that exists only as the ControlToValidate target of
		/// _customValidatorCardFormats, whose real check looks at the card format check boxes.
		/// </summary>
		private TextBox _textBoxPlaceholderValidator;
		private CustomValidator _customValidatorCardFormats;
		private Label _labelFormatRuleInfo;
		/// <summary>
		/// Never assigned after construction, so the disposing branch of Dispose has nothing to
		/// release here.
		/// </summary>
		private readonly IContainer components = null;
		/// <summary>
		/// Taken from the open ConfigHW form by GetNdeCollections; while null, the Create menu item
		/// is disabled and CreateHoliday returns at once.
		/// </summary>
		private NdeHolidayCollection _ndeHolidayCollection;
		private Label _labelAutoUnlocksSelected;
		private Label _labelAutoUnlockMax;
		private Label _labelHolidaysSelected;
		private Label _labelHolidayMax;
		private Label _labelGmtRegion;
		private ComboBox _comboBoxGmtRegion;
		private CustomValidator _customValidatorHolidayCount;
		/// <summary>
		/// Validates the auto-unlock checked list against the limit of 8.
		/// </summary>
		private CustomValidator _customValidatoTimeZoneCount;
		private Label _labelUpdateFrequency;
		private ComboBox _comboBoxUpdateFrequency;
		private RadioButton _radioButtonGe4002;
		private RadioButton _radioButtonGe4001;
		private TabPage _tabPageAccessGroup;
		/// <summary>
		/// (node id, name) pairs of the NDE time zones the user may view, rebuilt by
		/// RefreshAccessGroupTimeZones; GetAccessGroupAssignmentsFromGrid uses it to turn a combo
		/// cell's name back into an id.
		/// </summary>
		private List<Tuple<short, string>> _ndeTimeZoneList = new List<Tuple<short, string>>();
		private DataGridView _dataGridViewAccessGroups;
		private CheckBox _checkBoxCardFormatConfigCard;
		private TelmeVan.Common.ucFilterSearch _ucFilterSearch;
		/// <summary>
		/// The context menus are built in field initializers but only get their text, items and
		/// click handlers in LoadControls.
		/// </summary>
		private readonly ContextMenuStrip _contextMenuStripHolidays = new ContextMenuStrip();
		private readonly ToolStripMenuItem _toolStripMenuHolidayCreate = new ToolStripMenuItem();
		private readonly ToolStripMenuItem _toolStripMenuHolidayEdit = new ToolStripMenuItem();
		private readonly ContextMenuStrip _contextMenuStripAutoUnlocks = new ContextMenuStrip();
		private readonly ToolStripMenuItem _toolStripMenuAutoUnlockCreate = new ToolStripMenuItem();
		private readonly ToolStripMenuItem _toolStripMenuAutoUnlockEdit = new ToolStripMenuItem();
		private Label _labelAccessGroupInstructions;
		private Label _labelConfigCardInstructions;
		private Label _labelNameOfDevice;
		private Label _labelDeviceName;
		private DataGridViewTextBoxColumn _textBoxColumnAccessGroupId;
		private DataGridViewTextBoxColumn _textBoxColumnAccessGroupName;
		private DataGridViewComboBoxColumn _comboBoxColumnNdeTimeZone;
		private GroupBox _groupBoxInteriorButtonOptions;
		/// <summary>
		/// Set together with _ndeHolidayCollection in GetNdeCollections; null disables creating
		/// auto-unlock time zones.
		/// </summary>
		private NdeTimeZoneCollection _ndeTimeZoneCollection;
		private ComboBox _comboBoxFunction;
		private CheckBox _checkBoxPrivacyBlink;
		private Label _labelFunction;
		private CheckBox _checkBoxBlinkInterior;
		private Panel _pnlReaderSense;
		private Label _labelSensitivityNote;
		private Label _labelReaderSensitivity;
		private ComboBox _comboReaderSensitivity;
		private TelmeVan.BusinessObject.Designer.GroupBox _groupBoxRmruOptions;
		private CheckBox _checkBoxBlinkInteriorRmru;
		private CheckBox _checkBoxBeeperRmru;
		private CheckBox _checkBoxCardFormat14443SecureMifarePlus;
		private CheckBox _checkBoxDoorPosition;
		private CheckBox _checkBoxInvalidCardPresAudits;

		/// <summary>
		/// InitializeComponent must run first: it sets the relock maximum to 30, which
		/// SetValuesForDeadbolts may then raise. IsEditMode keeps the base class default.
		/// </summary>
		[Localizable(false)]
		public NdeLockProperties(EngageLock engageLock)
			: base()
		{
			InitializeComponent();

			_AccessObject = engageLock;
			_engageLock = engageLock;
			SetValuesForDeadbolts();
			SetupSearchControl();
		}

		/// <summary>
		/// Same as the other constructor, but also sets IsEditMode; ConfigureForOnlineLocks reads
		/// it to decide whether Cancel and the control box stay usable.
		/// </summary>
		[Localizable(false)]
		public NdeLockProperties(EngageLock engageLock, bool isEditMode)
			: base()
		{
			InitializeComponent();

			_AccessObject = engageLock;
			_engageLock = engageLock;
			IsEditMode = isEditMode;
			SetValuesForDeadbolts();
			SetupSearchControl();
		}

		/// <summary>
		/// For RMRU-like devices the card format and access group tabs are removed, and the card
		/// format validator is made to always pass. The RMRU group is shown in place of the relock
		/// and interior button groups; GetControls reads its beeper and blink boxes for the same
		/// device kinds.
		/// </summary>
		private void InitializeRmru()
		{
			_TabControlProperties.TabPages.Remove(_tabPageCardFormat);
			_TabControlProperties.TabPages.Remove(_tabPageAccessGroup);

			// The designer-wired handler is detached first; otherwise it would still run alongside
			// the lambda and could set Valid to false when no format box is checked.
			_customValidatorCardFormats.Validating -= _customValidatorCardFormats_Validating;
			_customValidatorCardFormats.Validating += (sender, e) =>
			{
				e.Valid = true; // skip validation for RMRU since it's always configured in config card mode
			};

			_pnlReaderSense.Visible = false;
			_comboBoxBatteryFailureMode.Visible = false;
			_labelBatteryFailure.Visible = false;
			_checkBoxFirstCardUnlock.Visible = false;
			_labelAdaDelay.Visible = false;
			_numericAdaDelay.Visible = false;
			_groupBoxInteriorButtonOptions.Visible = false;
			_groupBoxRelockProperties.Visible = false;
			_groupBoxRmruOptions.Visible = true;
			_checkBoxInvalidCardPresAudits.Visible = false;
		}

		/// <summary>
		/// CTE devices lose only the card format tab, so the access group tab and the relock group
		/// stay visible, unlike in InitializeRmru.
		/// </summary>
		private void InitializeCte()
		{
			_TabControlProperties.TabPages.Remove(_tabPageCardFormat);

			// Same swap as in InitializeRmru: the real format check is detached so the hidden tab
			// can never block OK.
			_customValidatorCardFormats.Validating -= _customValidatorCardFormats_Validating;
			_customValidatorCardFormats.Validating += (sender, e) =>
			{
				e.Valid = true; // skip validation for CTE since it's always configured in config card mode
			};

			
			_checkBoxBeeper.Visible = false;
			_pnlReaderSense.Visible = false;
			_comboBoxBatteryFailureMode.Visible = false;
			_labelBatteryFailure.Visible = false;
			_groupBoxInteriorButtonOptions.Visible = false;
			_groupBoxRmruOptions.Visible = false;
		}

		/// <summary>
		/// Styling is applied before InitControl, and the text and leave events are hooked
		/// afterwards.
		/// </summary>
		private void SetupSearchControl()
		{
			_ucFilterSearch.ForeColor = Color.DarkGray;
			_ucFilterSearch.BackColor = Color.White;
			_ucFilterSearch.FontStyle = FontStyle.Italic;
			_ucFilterSearch.InitControl();
			_ucFilterSearch.CtrlTextChanged += UcFilterSearchCtrlTextChanged;
			_ucFilterSearch.CtrlLeave += UcFilterSearchCtrlLeave;
		}

		/// <summary>
		/// Leaving the search box makes every grid row visible again, dropping whatever filter was
		/// typed.
		/// </summary>
		private void UcFilterSearchCtrlLeave(object sender, EventArgs e)
		{
			try
			{
				foreach (DataGridViewRow row in _dataGridViewAccessGroups.Rows)
				{
					row.Visible = true;
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandlePropertiesDialogError();
			}
		}

		/// <summary>
		/// Row filtering is delegated to the static helper on CardProperties, which is given the
		/// grid and the search control.
		/// </summary>
		private void UcFilterSearchCtrlTextChanged(object sender, EventArgs e)
		{
			try
			{
				TelmeVan.AccessUI.PropertiesDialogs.CardProperties.ApplyFilter(_dataGridViewAccessGroups, _ucFilterSearch);
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandlePropertiesDialogError();
			}
		}

		/// <summary>
		/// Steps run in order. Device-kind setup comes first, the lists are bound before their
		/// count labels read CheckedItems, and the function combo is filled before the
		/// empty-selection fallback. ConfigureForOnlineLocks runs last so it can override the
		/// instruction text and visibility set earlier. On failure the exception is wrapped and
		/// rethrown only when the handler asks for it.
		/// </summary>
		protected override void LoadControls()
		{
			try
			{
				// This device-kind test is repeated in GetControls for the beeper and blink
				// values; all three places must match.
				if (_engageLock is EngageRmruLock || _engageLock is LinkedEngageLockRmru || _engageLock.DeviceType == EngageDeviceType.Lro || _engageLock.DeviceType == EngageDeviceType.Br40 || _engageLock.DeviceType == EngageDeviceType.Eru)
				{
					InitializeRmru();
				}
                else if (_engageLock is LinkedEngageLockCte|| _engageLock.DeviceType == EngageDeviceType.LCte || _engageLock.DeviceType == EngageDeviceType.Cte1)
				{
					InitializeCte();
				}

				// Enabled state comes from the lock itself; for RMRU-like devices the group is
				// hidden anyway.
				_groupBoxInteriorButtonOptions.Enabled = _engageLock.SupportsInteriorPushButtonOptions();

				_TextBoxName.Text = _engageLock.Name;
				_TextBoxDescription.Text = _engageLock.Description;
				_LabelInstructions.Text = Resources.NdeLockProperties_LoadControls_Enter_the_information_for_the_ENGAGE__Offline__Door_;
				_textBoxDeviceId.Text = _engageLock.DeviceId;

				// NumericUpDown.Value throws ArgumentOutOfRangeException outside Minimum..Maximum:
				// 1..30 for relock (1..60 for LinkedSchlageControl), 1..255 for ADA and held-open,
				// so a stored 0 lands in the catch below.
				_numericRelockDelay.Value = _engageLock.StrikeMinimumTime;
				_numericAdaDelay.Value = _engageLock.AdaDoorHoldOpenTime;
				_checkBoxFirstCardUnlock.Checked = _engageLock.IsFirstCardUnlock;
				_checkBoxBeeper.Checked = _engageLock.BeeperEnabled;
				_checkBoxBeeperRmru.Checked = _engageLock.BeeperEnabled;
				_numericHeldOpenDelay.Value = _engageLock.DoorHoldOpenTime;
				// The combo holds three fixed items, so only 0..2 (or -1 for none) can be selected
				// without an exception.
				_comboBoxBatteryFailureMode.SelectedIndex = _engageLock.OfflineModeId;
				// DisplayMember and ValueMember are set before DataSource, and the stored region
				// is matched against TimeZoneInfo.Id strings.
				var timezones = TimeZoneInfo.GetSystemTimeZones();
				_comboBoxGmtRegion.DisplayMember = "DisplayName";
				_comboBoxGmtRegion.ValueMember = "Id";
				_comboBoxGmtRegion.DataSource = timezones;
				_comboBoxGmtRegion.SelectedValue = _engageLock.TimeZoneRegionId;

				// Must run before any right-click on the lists, because the MouseDown handlers
				// enable Create from the fields it fills.
				GetNdeCollections();

				_toolStripMenuHolidayCreate.Text = ResUI.Create;
				_toolStripMenuHolidayEdit.Text = Access.Common.ResUI.Edit;
				_toolStripMenuHolidayCreate.Click += ToolStripMenuHolidayCreateOnClick;
				_toolStripMenuHolidayEdit.Click += ToolStripMenuHolidayEditOnClick;

				_contextMenuStripHolidays.Items.Add(_toolStripMenuHolidayCreate);
				_contextMenuStripHolidays.Items.Add(_toolStripMenuHolidayEdit);
				_checkedListBoxHolidays.ContextMenuStrip = _contextMenuStripHolidays;

				_toolStripMenuAutoUnlockCreate.Text = ResUI.Create;
				_toolStripMenuAutoUnlockEdit.Text = Access.Common.ResUI.Edit;
				_toolStripMenuAutoUnlockCreate.Click += ToolStripMenuAutoUnlockCreateOnClick;
				_toolStripMenuAutoUnlockEdit.Click += ToolStripMenuAutoUnlockEditOnClick;

				_contextMenuStripAutoUnlocks.Items.Add(_toolStripMenuAutoUnlockCreate);
				_contextMenuStripAutoUnlocks.Items.Add(_toolStripMenuAutoUnlockEdit);
				_checkedListBoxAutoUnlocks.ContextMenuStrip = _contextMenuStripAutoUnlocks;

				// Stored ids are checked through SetItemChecked, which fires the ItemCheck cap;
				// the label is then set from the real checked count.
				LoadHolidays(_engageLock.HolidayNodeIds); 
				_labelHolidaysSelected.Text = _checkedListBoxHolidays.CheckedItems.Count.ToString();
				// The same literal 32 appears in the ItemCheck handler and the count validator.
				_labelHolidayMax.Text = @"/" + 32;
				_customValidatorHolidayCount.ErrorMessage = string.Format(Resources.NdeLockProperties_LoadControls_You_have_exceeded_the_maximum_Holiday_limit_of__0___Please_revise_your_selection_to_support_the_maximum_limit_, (short)32);

				LoadTimeZones(_engageLock.AutoUnlockTimezoneIds); 
				_labelAutoUnlocksSelected.Text = _checkedListBoxAutoUnlocks.CheckedItems.Count.ToString();
				_labelAutoUnlockMax.Text = @"/" + 8;
				_customValidatoTimeZoneCount.ErrorMessage = string.Format(Resources.NdeLockProperties_LoadControls_You_have_exceeded_the_maximum_Auto_Unlock_limit_of__0___Please_revise_your_selection_to_support_the_maximum_limit_, (short)8);

				// The model passed is always ApartmentOfficeLockTwo, so all four function options
				// are always offered.
				LoadLockFunctionOptions(EngageLeLockModel.ApartmentOfficeLockTwo, _engageLock.EngageType);
				_checkBoxBlinkInterior.Checked = _engageLock.BlinkIntLed;
				_checkBoxBlinkInteriorRmru.Checked = _engageLock.BlinkIntLed;
				_checkBoxPrivacyBlink.Checked = _engageLock.RapidBlink;
				// Setting these boxes fires their CheckedChanged handlers. ConfigCard is applied
				// last, so when its bit is set, EnableStandardCardFormats(false) clears any other
				// format loaded from the same flag.
				LoadCurrentCardFomats();
				// The frequency handler is detached inside this call, so loading never shows the
				// sync warning.
				LoadLockFrequencyOptions();
				PopulateAccessGroupGrid();
				LoadReaderSensitivityOptions();
				// Matched by value equality against the three boxed enum items added by the call
				// just above.
				_comboReaderSensitivity.SelectedItem = _engageLock.ReaderSensitivity;
				// Checked means the DoorForced bit is clear. The box starts unchecked, so load
				// only ever checks it and the confirmation prompt never appears here. Example:
				// SuppressedAlerts = DoorForced gives false, with no change and no event.
				_checkBoxDoorPosition.Checked = (_engageLock.SuppressedAlerts & AlertSelection.DoorForced) == 0;

				_checkBoxInvalidCardPresAudits.Checked = _engageLock.GenerateInvalidCardAudits;

				// Only manually added locks allow the device id to be edited.
				_textBoxDeviceId.Enabled = _engageLock.ManualAdd;

				ConfigureForOnlineLocks();

				if (_comboBoxFunction.SelectedIndex == -1)
				{
					_comboBoxFunction.SelectedIndex = 0; // Storeroom is the default for Volt, don't want the combobox left empty
				}

				// The reader sensitivity panel stays visible but is disabled for locks that do not
				// support the option.
				_pnlReaderSense.Enabled = _engageLock.SupportsReaderSensitivityOption();
			} 
			catch (Exception x)
			{
				// The original exception is traced before it is wrapped, so its details are kept
				// even if the handler swallows the wrapper.
				x.WriteToTrace();
				AccessUIException exception = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, x);
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw exception;
				}
			}
		}

		/// <summary>
		/// Applies only to the five linked namespaces and returns at once for all others. When the
		/// dialog is not in edit mode, Cancel and the control box are turned off, so the dialog can
		/// only be closed through OK. Update frequency is hidden and the region is locked, but both
		/// are still written back by GetControls.
		/// </summary>
		private void ConfigureForOnlineLocks()
		{
			if (_engageLock.NameSpaceID != NameSpaceIdEnum.LinkedNdeLock &&
				_engageLock.NameSpaceID != NameSpaceIdEnum.LinkedSchlageControl &&
				_engageLock.NameSpaceID != NameSpaceIdEnum.LinkedLELock &&
				_engageLock.NameSpaceID != NameSpaceIdEnum.LinkedRmruLock && 
				_engageLock.NameSpaceID != NameSpaceIdEnum.LinkedCteLock)
			{
				return; // Not an online lock
			}

			if (!IsEditMode)
			{
				ControlBox = false;
				_ButtonCancel.Enabled = false;
			}

			_TabPageMain.Text = Resources.NdeLockProperties_ConfigureForOnlineLocks_Door_Settings;

			_labelUpdateFrequency.Visible = false;
			_comboBoxUpdateFrequency.Visible = false;
			_comboBoxGmtRegion.Enabled = false;
			_labelDeviceName.Visible = true;
			_labelNameOfDevice.Visible = true;
			_labelNameOfDevice.Text = _engageLock.HardwareName ?? string.Empty;

			_LabelInstructions.Text = Resources.NdeLockProperties_ConfigureForOnlineLocks_Enter_the_information_for_the_ENGAGE__Online__Door_;

			// Schlage Control locks additionally lose the card format and holiday tabs and every
			// battery, delay, first-card and door-position control; their values keep whatever
			// LoadControls put in them.
			if (_engageLock.NameSpaceID == NameSpaceIdEnum.LinkedSchlageControl)
			{
				_TabPageMain.Text = Resources.NdeLockProperties_ConfigureForOnlineLocks_Schlage_Control_Settings;

				_TabControlProperties.TabPages.Remove(_tabPageCardFormat);
				_TabControlProperties.TabPages.Remove(_tabPageHolidaySchedule);

				_comboBoxBatteryFailureMode.Visible = false;
				_labelBatteryFailure.Visible = false;
				_labelAdaDelay.Visible = false;
				_numericAdaDelay.Visible = false;
				_labelHeldOpenDelay.Visible = false;
				_numericHeldOpenDelay.Visible = false;
				_checkBoxFirstCardUnlock.Visible = false;

				_checkBoxDoorPosition.Visible = false;
			}
		}


		/// <summary>
		/// Runs in the constructor, before LoadControls assigns the relock Value, so stored delays
		/// up to 60 are accepted for LinkedSchlageControl locks.
		/// </summary>
		private void SetValuesForDeadbolts()
		{
			if (_engageLock.NameSpaceID == NameSpaceIdEnum.LinkedSchlageControl)
			{
				_numericRelockDelay.Maximum = MaxDeadboltRelockDelay;
			}
		}

		[SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters", Justification = "Generated code.")]
		protected override void GetControls()
		{
			try
			{
				_engageLock.Name = _TextBoxName.Text.Trim();
				_engageLock.Description = _TextBoxDescription.Text.Trim();
				_engageLock.DeviceId = _textBoxDeviceId.Text.Trim();
				_engageLock.StrikeMinimumTime = (int) _numericRelockDelay.Value;
				_engageLock.AdaDoorHoldOpenTime = (int)_numericAdaDelay.Value;
				_engageLock.IsFirstCardUnlock = _checkBoxFirstCardUnlock.Checked;
				// Same device-kind test as in LoadControls: RMRU-like locks take the beeper from
				// the RMRU group box.
				_engageLock.BeeperEnabled = (_engageLock is EngageRmruLock || _engageLock is LinkedEngageLockRmru || _engageLock.DeviceType == EngageDeviceType.Lro || _engageLock.DeviceType == EngageDeviceType.Br40 || _engageLock.DeviceType == EngageDeviceType.Eru) ? _checkBoxBeeperRmru.Checked : _checkBoxBeeper.Checked;
				_engageLock.DoorHoldOpenTime = (int) _numericHeldOpenDelay.Value;
				_engageLock.OfflineModeId = _comboBoxBatteryFailureMode.SelectedIndex;
				// SelectedValue is the TimeZoneInfo Id string because ValueMember is Id.
				_engageLock.TimeZoneRegionId = _comboBoxGmtRegion.SelectedValue.ToString();
				// Ids come from the checked items of the bound list, so ids dropped during load
				// (missing or not viewable) are removed from the lock on save.
				_engageLock.HolidayNodeIds = _checkedListBoxHolidays.CheckedItems.Cast<NdeHoliday>().Select(x => x.Node_ID).ToList();
				_engageLock.AutoUnlockTimezoneIds = _checkedListBoxAutoUnlocks.CheckedItems.Cast<NdeTimeZone>().Select(x => x.Node_ID).ToList();
				_engageLock.CardDataFormatFlag = GetUserSelectedCardformats();
				// Unboxing to short works because ValueMember points at the short Item2 of the
				// bound tuples.
				_engageLock.UpdateFequency = (short)_comboBoxUpdateFrequency.SelectedValue; 
				// Rows left at the sentinel are omitted, so unassigned groups are absent from the
				// dictionary rather than mapped to a value.
				_engageLock.AccessGroupTimeZoneDictionary = GetAccessGroupAssignmentsFromGrid();
				// Yields 1, 3, 5 or 6 from the tuple list built in LoadLockFunctionOptions.
				_engageLock.EngageType = (short)_comboBoxFunction.SelectedValue;
				_engageLock.BlinkIntLed = (_engageLock is EngageRmruLock || _engageLock is LinkedEngageLockRmru || _engageLock.DeviceType == EngageDeviceType.Lro || _engageLock.DeviceType == EngageDeviceType.Br40 || _engageLock.DeviceType == EngageDeviceType.Eru) ? _checkBoxBlinkInteriorRmru.Checked : _checkBoxBlinkInterior.Checked;
				_engageLock.RapidBlink = _checkBoxPrivacyBlink.Checked;
				_engageLock.ReaderSensitivity = (EngageReaderSensitivity) _comboReaderSensitivity.SelectedItem;
				_engageLock.SuppressedAlerts = _checkBoxDoorPosition.Checked ? AlertSelection.None : AlertSelection.DoorForced; // Inverting this since default "true" in DB is for checking Door Forced Open Alert
				_engageLock.GenerateInvalidCardAudits = _checkBoxInvalidCardPresAudits.Checked;
			} 
			catch (Exception x)
			{
				x.WriteToTrace();
				AccessUIException exception = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, x);
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw exception;
				}
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer-style setup: it builds every control, sets the relock range to 1..30 and the
		/// ADA and held-open ranges to 1..255, checks the GE 4002 radio by default, and wires the
		/// handlers that InitializeRmru and InitializeCte later detach.
		/// </summary>
		[SuppressMessage("Layout", "MEN003:Method is too long", Justification = "Generated code.")]
		[SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters", Justification = "Generated code.")]
		private void InitializeComponent()
		{
			var resources = new System.ComponentModel.ComponentResourceManager(typeof(NdeLockProperties));
			this._tabPageHolidaySchedule = new System.Windows.Forms.TabPage();
			this._groupBoxAutoUnlock = new System.Windows.Forms.GroupBox();
			this._labelAutoUnlocksSelected = new System.Windows.Forms.Label();
			this._labelAutoUnlockMax = new System.Windows.Forms.Label();
			this._buttonUnCheckAllAutoUnlocks = new System.Windows.Forms.Button();
			this._buttonCheckAllAutoUnlocks = new System.Windows.Forms.Button();
			this._checkedListBoxAutoUnlocks = new System.Windows.Forms.CheckedListBox();
			this._groupBoxHolidays = new System.Windows.Forms.GroupBox();
			this._labelHolidaysSelected = new System.Windows.Forms.Label();
			this._labelHolidayMax = new System.Windows.Forms.Label();
			this._buttonUnCheckAllHolidays = new System.Windows.Forms.Button();
			this._buttonCheckAllHolidays = new System.Windows.Forms.Button();
			this._checkedListBoxHolidays = new System.Windows.Forms.CheckedListBox();
			this._tabPageCardFormat = new System.Windows.Forms.TabPage();
			this._labelConfigCardInstructions = new System.Windows.Forms.Label();
			this._checkBoxCardFormatConfigCard = new System.Windows.Forms.CheckBox();
			this._labelFormatRuleInfo = new System.Windows.Forms.Label();
			this._groupBoxSmartCardFormats = new System.Windows.Forms.GroupBox();
			this._checkBoxCardFormat14443SecureMifarePlus = new System.Windows.Forms.CheckBox();
			this._checkBoxCardFormatIClass40BitUidCsn = new System.Windows.Forms.CheckBox();
			this._checkBoxCardFormat15693UidCsn = new System.Windows.Forms.CheckBox();
			this._checkBoxCardFormat14443Ev1Noc = new System.Windows.Forms.CheckBox();
			this._checkBoxCardFormat14443SecureMifare = new System.Windows.Forms.CheckBox();
			this._checkBoxCardFormat14443UidCsn = new System.Windows.Forms.CheckBox();
			this._groupBoxProxFormats = new System.Windows.Forms.GroupBox();
			this._groupBoxGe = new System.Windows.Forms.GroupBox();
			this._radioButtonGe4002 = new System.Windows.Forms.RadioButton();
			this._radioButtonGe4001 = new System.Windows.Forms.RadioButton();
			this._checkBoxCardFormatGeCasi = new System.Windows.Forms.CheckBox();
			this._checkBoxCardFormatAwid = new System.Windows.Forms.CheckBox();
			this._checkBoxCardFormatSchageHid = new System.Windows.Forms.CheckBox();
			this._textBoxPlaceholderValidator = new System.Windows.Forms.TextBox();
			this._groupBoxRelockProperties = new System.Windows.Forms.GroupBox();
			this._numericRelockDelay = new System.Windows.Forms.NumericUpDown();
			this._checkBoxFirstCardUnlock = new System.Windows.Forms.CheckBox();
			this._labelRelockDelay = new System.Windows.Forms.Label();
			this._checkBoxBeeper = new System.Windows.Forms.CheckBox();
			this._numericAdaDelay = new System.Windows.Forms.NumericUpDown();
			this._labelAdaDelay = new System.Windows.Forms.Label();
			this._groupBoxAdditionalSettings = new System.Windows.Forms.GroupBox();
			this._checkBoxDoorPosition = new System.Windows.Forms.CheckBox();
			this._pnlReaderSense = new System.Windows.Forms.Panel();
			this._labelSensitivityNote = new System.Windows.Forms.Label();
			this._labelReaderSensitivity = new System.Windows.Forms.Label();
			this._comboReaderSensitivity = new System.Windows.Forms.ComboBox();
			this._labelUpdateFrequency = new System.Windows.Forms.Label();
			this._comboBoxUpdateFrequency = new System.Windows.Forms.ComboBox();
			this._numericHeldOpenDelay = new System.Windows.Forms.NumericUpDown();
			this._comboBoxBatteryFailureMode = new System.Windows.Forms.ComboBox();
			this._labelGmtRegion = new System.Windows.Forms.Label();
			this._labelBatteryFailure = new System.Windows.Forms.Label();
			this._comboBoxGmtRegion = new System.Windows.Forms.ComboBox();
			this._labelHeldOpenDelay = new System.Windows.Forms.Label();
			this._labelDeviceId = new System.Windows.Forms.Label();
			this._textBoxDeviceId = new System.Windows.Forms.TextBox();
			this._customValidatorDeviceId = new TelmeVan.CustomValidation.CustomValidator();
			this._customValidatorCardFormats = new TelmeVan.CustomValidation.CustomValidator();
			this._customValidatorHolidayCount = new TelmeVan.CustomValidation.CustomValidator();
			this._customValidatoTimeZoneCount = new TelmeVan.CustomValidation.CustomValidator();
			this._labelNameOfDevice = new System.Windows.Forms.Label();
			this._labelDeviceName = new System.Windows.Forms.Label();
			this._tabPageAccessGroup = new System.Windows.Forms.TabPage();
			this._ucFilterSearch = new TelmeVan.Common.ucFilterSearch();
			this._dataGridViewAccessGroups = new System.Windows.Forms.DataGridView();
			this._textBoxColumnAccessGroupId = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this._textBoxColumnAccessGroupName = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this._comboBoxColumnNdeTimeZone = new System.Windows.Forms.DataGridViewComboBoxColumn();
			this._labelAccessGroupInstructions = new System.Windows.Forms.Label();
			this._comboBoxFunction = new System.Windows.Forms.ComboBox();
			this._labelFunction = new System.Windows.Forms.Label();
			this._checkBoxBlinkInterior = new System.Windows.Forms.CheckBox();
			this._checkBoxPrivacyBlink = new System.Windows.Forms.CheckBox();
			this._groupBoxInteriorButtonOptions = new System.Windows.Forms.GroupBox();
			this._groupBoxRmruOptions = new TelmeVan.BusinessObject.Designer.GroupBox();
			this._checkBoxBeeperRmru = new System.Windows.Forms.CheckBox();
			this._checkBoxBlinkInteriorRmru = new System.Windows.Forms.CheckBox();
			this._checkBoxInvalidCardPresAudits = new System.Windows.Forms.CheckBox();
			this._TabControlProperties.SuspendLayout();
			this._TabPageMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
			this._tabPageHolidaySchedule.SuspendLayout();
			this._groupBoxAutoUnlock.SuspendLayout();
			this._groupBoxHolidays.SuspendLayout();
			this._tabPageCardFormat.SuspendLayout();
			this._groupBoxSmartCardFormats.SuspendLayout();
			this._groupBoxProxFormats.SuspendLayout();
			this._groupBoxGe.SuspendLayout();
			this._groupBoxRelockProperties.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._numericRelockDelay)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._numericAdaDelay)).BeginInit();
			this._groupBoxAdditionalSettings.SuspendLayout();
			this._pnlReaderSense.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._numericHeldOpenDelay)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._customValidatorDeviceId)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._customValidatorCardFormats)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._customValidatorHolidayCount)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._customValidatoTimeZoneCount)).BeginInit();
			this._tabPageAccessGroup.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._dataGridViewAccessGroups)).BeginInit();
			this._groupBoxInteriorButtonOptions.SuspendLayout();
			this._groupBoxRmruOptions.SuspendLayout();
			this.SuspendLayout();
			// 
			// _TabControlProperties
			// 
			this._TabControlProperties.Controls.Add(this._tabPageHolidaySchedule);
			this._TabControlProperties.Controls.Add(this._tabPageCardFormat);
			this._TabControlProperties.Controls.Add(this._tabPageAccessGroup);
			resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
			this._TabControlProperties.Controls.SetChildIndex(this._tabPageAccessGroup, 0);
			this._TabControlProperties.Controls.SetChildIndex(this._tabPageCardFormat, 0);
			this._TabControlProperties.Controls.SetChildIndex(this._tabPageHolidaySchedule, 0);
			this._TabControlProperties.Controls.SetChildIndex(this._tabPagePermissions, 0);
			this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
			// 
			// _TabPageMain
			// 
			this._TabPageMain.Controls.Add(this._groupBoxRmruOptions);
			this._TabPageMain.Controls.Add(this._groupBoxInteriorButtonOptions);
			this._TabPageMain.Controls.Add(this._labelDeviceName);
			this._TabPageMain.Controls.Add(this._labelNameOfDevice);
			this._TabPageMain.Controls.Add(this._textBoxDeviceId);
			this._TabPageMain.Controls.Add(this._labelDeviceId);
			this._TabPageMain.Controls.Add(this._groupBoxAdditionalSettings);
			this._TabPageMain.Controls.Add(this._groupBoxRelockProperties);
			resources.ApplyResources(this._TabPageMain, "_TabPageMain");
			this._TabPageMain.Controls.SetChildIndex(this._groupBoxRelockProperties, 0);
			this._TabPageMain.Controls.SetChildIndex(this._groupBoxAdditionalSettings, 0);
			this._TabPageMain.Controls.SetChildIndex(this._labelDeviceId, 0);
			this._TabPageMain.Controls.SetChildIndex(this._textBoxDeviceId, 0);
			this._TabPageMain.Controls.SetChildIndex(this._labelNameOfDevice, 0);
			this._TabPageMain.Controls.SetChildIndex(this._labelDeviceName, 0);
			this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
			this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
			this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
			this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
			this._TabPageMain.Controls.SetChildIndex(this._groupBoxInteriorButtonOptions, 0);
			this._TabPageMain.Controls.SetChildIndex(this._groupBoxRmruOptions, 0);
			// 
			// _LabelInstructions
			// 
			resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
			// 
			// _ButtonCancel
			// 
			resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
			// 
			// _ButtonOK
			// 
			resources.ApplyResources(this._ButtonOK, "_ButtonOK");
			// 
			// _checkSetDefault
			// 
			resources.ApplyResources(this._checkSetDefault, "_checkSetDefault");
			// 
			// _tabPagePermissions
			// 
			resources.ApplyResources(this._tabPagePermissions, "_tabPagePermissions");
			// 
			// _tabPageHolidaySchedule
			// 
			this._tabPageHolidaySchedule.Controls.Add(this._groupBoxAutoUnlock);
			this._tabPageHolidaySchedule.Controls.Add(this._groupBoxHolidays);
			resources.ApplyResources(this._tabPageHolidaySchedule, "_tabPageHolidaySchedule");
			this._tabPageHolidaySchedule.Name = "_tabPageHolidaySchedule";
			this._tabPageHolidaySchedule.UseVisualStyleBackColor = true;
			// 
			// _groupBoxAutoUnlock
			// 
			this._groupBoxAutoUnlock.Controls.Add(this._labelAutoUnlocksSelected);
			this._groupBoxAutoUnlock.Controls.Add(this._labelAutoUnlockMax);
			this._groupBoxAutoUnlock.Controls.Add(this._buttonUnCheckAllAutoUnlocks);
			this._groupBoxAutoUnlock.Controls.Add(this._buttonCheckAllAutoUnlocks);
			this._groupBoxAutoUnlock.Controls.Add(this._checkedListBoxAutoUnlocks);
			resources.ApplyResources(this._groupBoxAutoUnlock, "_groupBoxAutoUnlock");
			this._groupBoxAutoUnlock.Name = "_groupBoxAutoUnlock";
			this._groupBoxAutoUnlock.TabStop = false;
			// 
			// _labelAutoUnlocksSelected
			// 
			resources.ApplyResources(this._labelAutoUnlocksSelected, "_labelAutoUnlocksSelected");
			this._labelAutoUnlocksSelected.Name = "_labelAutoUnlocksSelected";
			// 
			// _labelAutoUnlockMax
			// 
			resources.ApplyResources(this._labelAutoUnlockMax, "_labelAutoUnlockMax");
			this._labelAutoUnlockMax.Name = "_labelAutoUnlockMax";
			// 
			// _buttonUnCheckAllAutoUnlocks
			// 
			resources.ApplyResources(this._buttonUnCheckAllAutoUnlocks, "_buttonUnCheckAllAutoUnlocks");
			this._buttonUnCheckAllAutoUnlocks.Name = "_buttonUnCheckAllAutoUnlocks";
			this._buttonUnCheckAllAutoUnlocks.UseVisualStyleBackColor = true;
			this._buttonUnCheckAllAutoUnlocks.Click += new System.EventHandler(this._buttonUnCheckAllAutoUnlocks_Click);
			// 
			// _buttonCheckAllAutoUnlocks
			// 
			resources.ApplyResources(this._buttonCheckAllAutoUnlocks, "_buttonCheckAllAutoUnlocks");
			this._buttonCheckAllAutoUnlocks.Name = "_buttonCheckAllAutoUnlocks";
			this._buttonCheckAllAutoUnlocks.UseVisualStyleBackColor = true;
			this._buttonCheckAllAutoUnlocks.Click += new System.EventHandler(this._buttonCheckAllAutoUnlocks_Click);
			// 
			// _checkedListBoxAutoUnlocks
			// 
			this._checkedListBoxAutoUnlocks.FormattingEnabled = true;
			resources.ApplyResources(this._checkedListBoxAutoUnlocks, "_checkedListBoxAutoUnlocks");
			this._checkedListBoxAutoUnlocks.Name = "_checkedListBoxAutoUnlocks";
			this._checkedListBoxAutoUnlocks.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this._checkedListBoxAutoUnlocks_ItemCheck);
			this._checkedListBoxAutoUnlocks.MouseDown += new System.Windows.Forms.MouseEventHandler(this._checkedListBoxAutoUnlocks_MouseDown);
			// 
			// _groupBoxHolidays
			// 
			this._groupBoxHolidays.Controls.Add(this._labelHolidaysSelected);
			this._groupBoxHolidays.Controls.Add(this._labelHolidayMax);
			this._groupBoxHolidays.Controls.Add(this._buttonUnCheckAllHolidays);
			this._groupBoxHolidays.Controls.Add(this._buttonCheckAllHolidays);
			this._groupBoxHolidays.Controls.Add(this._checkedListBoxHolidays);
			resources.ApplyResources(this._groupBoxHolidays, "_groupBoxHolidays");
			this._groupBoxHolidays.Name = "_groupBoxHolidays";
			this._groupBoxHolidays.TabStop = false;
			// 
			// _labelHolidaysSelected
			// 
			resources.ApplyResources(this._labelHolidaysSelected, "_labelHolidaysSelected");
			this._labelHolidaysSelected.Name = "_labelHolidaysSelected";
			// 
			// _labelHolidayMax
			// 
			resources.ApplyResources(this._labelHolidayMax, "_labelHolidayMax");
			this._labelHolidayMax.Name = "_labelHolidayMax";
			// 
			// _buttonUnCheckAllHolidays
			// 
			resources.ApplyResources(this._buttonUnCheckAllHolidays, "_buttonUnCheckAllHolidays");
			this._buttonUnCheckAllHolidays.Name = "_buttonUnCheckAllHolidays";
			this._buttonUnCheckAllHolidays.UseVisualStyleBackColor = true;
			this._buttonUnCheckAllHolidays.Click += new System.EventHandler(this._buttonUnCheckAllHolidays_Click);
			// 
			// _buttonCheckAllHolidays
			// 
			resources.ApplyResources(this._buttonCheckAllHolidays, "_buttonCheckAllHolidays");
			this._buttonCheckAllHolidays.Name = "_buttonCheckAllHolidays";
			this._buttonCheckAllHolidays.UseVisualStyleBackColor = true;
			this._buttonCheckAllHolidays.Click += new System.EventHandler(this._buttonCheckAllHolidays_Click);
			// 
			// _checkedListBoxHolidays
			// 
			this._checkedListBoxHolidays.FormattingEnabled = true;
			resources.ApplyResources(this._checkedListBoxHolidays, "_checkedListBoxHolidays");
			this._checkedListBoxHolidays.Name = "_checkedListBoxHolidays";
			this._checkedListBoxHolidays.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this._checkedListBoxHolidays_ItemCheck);
			this._checkedListBoxHolidays.MouseDown += new System.Windows.Forms.MouseEventHandler(this._checkedListBoxHolidays_MouseDown);
			// 
			// _tabPageCardFormat
			// 
			this._tabPageCardFormat.Controls.Add(this._labelConfigCardInstructions);
			this._tabPageCardFormat.Controls.Add(this._checkBoxCardFormatConfigCard);
			this._tabPageCardFormat.Controls.Add(this._labelFormatRuleInfo);
			this._tabPageCardFormat.Controls.Add(this._groupBoxSmartCardFormats);
			this._tabPageCardFormat.Controls.Add(this._groupBoxProxFormats);
			this._tabPageCardFormat.Controls.Add(this._textBoxPlaceholderValidator);
			resources.ApplyResources(this._tabPageCardFormat, "_tabPageCardFormat");
			this._tabPageCardFormat.Name = "_tabPageCardFormat";
			this._tabPageCardFormat.UseVisualStyleBackColor = true;
			// 
			// _labelConfigCardInstructions
			// 
			resources.ApplyResources(this._labelConfigCardInstructions, "_labelConfigCardInstructions");
			this._labelConfigCardInstructions.Name = "_labelConfigCardInstructions";
			// 
			// _checkBoxCardFormatConfigCard
			// 
			resources.ApplyResources(this._checkBoxCardFormatConfigCard, "_checkBoxCardFormatConfigCard");
			this._checkBoxCardFormatConfigCard.Name = "_checkBoxCardFormatConfigCard";
			this._checkBoxCardFormatConfigCard.UseVisualStyleBackColor = true;
			this._checkBoxCardFormatConfigCard.CheckedChanged += new System.EventHandler(this._checkBoxCardFormatConfigCard_CheckedChanged);
			// 
			// _labelFormatRuleInfo
			// 
			resources.ApplyResources(this._labelFormatRuleInfo, "_labelFormatRuleInfo");
			this._labelFormatRuleInfo.Name = "_labelFormatRuleInfo";
			// 
			// _groupBoxSmartCardFormats
			// 
			this._groupBoxSmartCardFormats.Controls.Add(this._checkBoxCardFormat14443SecureMifarePlus);
			this._groupBoxSmartCardFormats.Controls.Add(this._checkBoxCardFormatIClass40BitUidCsn);
			this._groupBoxSmartCardFormats.Controls.Add(this._checkBoxCardFormat15693UidCsn);
			this._groupBoxSmartCardFormats.Controls.Add(this._checkBoxCardFormat14443Ev1Noc);
			this._groupBoxSmartCardFormats.Controls.Add(this._checkBoxCardFormat14443SecureMifare);
			this._groupBoxSmartCardFormats.Controls.Add(this._checkBoxCardFormat14443UidCsn);
			resources.ApplyResources(this._groupBoxSmartCardFormats, "_groupBoxSmartCardFormats");
			this._groupBoxSmartCardFormats.Name = "_groupBoxSmartCardFormats";
			this._groupBoxSmartCardFormats.TabStop = false;
			// 
			// _checkBoxCardFormat14443SecureMifarePlus
			// 
			resources.ApplyResources(this._checkBoxCardFormat14443SecureMifarePlus, "_checkBoxCardFormat14443SecureMifarePlus");
			this._checkBoxCardFormat14443SecureMifarePlus.Name = "_checkBoxCardFormat14443SecureMifarePlus";
			this._checkBoxCardFormat14443SecureMifarePlus.UseVisualStyleBackColor = true;
			this._checkBoxCardFormat14443SecureMifarePlus.CheckedChanged += new System.EventHandler(this._checkBoxCardFormat14443SecureMifarePlus_CheckedChanged);
			// 
			// _checkBoxCardFormatIClass40BitUidCsn
			// 
			resources.ApplyResources(this._checkBoxCardFormatIClass40BitUidCsn, "_checkBoxCardFormatIClass40BitUidCsn");
			this._checkBoxCardFormatIClass40BitUidCsn.Name = "_checkBoxCardFormatIClass40BitUidCsn";
			this._checkBoxCardFormatIClass40BitUidCsn.UseVisualStyleBackColor = true;
			// 
			// _checkBoxCardFormat15693UidCsn
			// 
			resources.ApplyResources(this._checkBoxCardFormat15693UidCsn, "_checkBoxCardFormat15693UidCsn");
			this._checkBoxCardFormat15693UidCsn.Name = "_checkBoxCardFormat15693UidCsn";
			this._checkBoxCardFormat15693UidCsn.UseVisualStyleBackColor = true;
			// 
			// _checkBoxCardFormat14443Ev1Noc
			// 
			resources.ApplyResources(this._checkBoxCardFormat14443Ev1Noc, "_checkBoxCardFormat14443Ev1Noc");
			this._checkBoxCardFormat14443Ev1Noc.Name = "_checkBoxCardFormat14443Ev1Noc";
			this._checkBoxCardFormat14443Ev1Noc.UseVisualStyleBackColor = true;
			this._checkBoxCardFormat14443Ev1Noc.CheckedChanged += new System.EventHandler(this._checkBoxCardFormat14443Ev1Noc_CheckedChanged);
			// 
			// _checkBoxCardFormat14443SecureMifare
			// 
			resources.ApplyResources(this._checkBoxCardFormat14443SecureMifare, "_checkBoxCardFormat14443SecureMifare");
			this._checkBoxCardFormat14443SecureMifare.Name = "_checkBoxCardFormat14443SecureMifare";
			this._checkBoxCardFormat14443SecureMifare.UseVisualStyleBackColor = true;
			this._checkBoxCardFormat14443SecureMifare.CheckedChanged += new System.EventHandler(this._checkBoxCardFormat14443SecureMifare_CheckedChanged);
			// 
			// _checkBoxCardFormat14443UidCsn
			// 
			resources.ApplyResources(this._checkBoxCardFormat14443UidCsn, "_checkBoxCardFormat14443UidCsn");
			this._checkBoxCardFormat14443UidCsn.Name = "_checkBoxCardFormat14443UidCsn";
			this._checkBoxCardFormat14443UidCsn.UseVisualStyleBackColor = true;
			this._checkBoxCardFormat14443UidCsn.CheckedChanged += new System.EventHandler(this._checkBoxCardFormat14443UidCsn_CheckedChanged);
			// 
			// _groupBoxProxFormats
			// 
			this._groupBoxProxFormats.Controls.Add(this._groupBoxGe);
			this._groupBoxProxFormats.Controls.Add(this._checkBoxCardFormatAwid);
			this._groupBoxProxFormats.Controls.Add(this._checkBoxCardFormatSchageHid);
			resources.ApplyResources(this._groupBoxProxFormats, "_groupBoxProxFormats");
			this._groupBoxProxFormats.Name = "_groupBoxProxFormats";
			this._groupBoxProxFormats.TabStop = false;
			// 
			// _groupBoxGe
			// 
			this._groupBoxGe.Controls.Add(this._radioButtonGe4002);
			this._groupBoxGe.Controls.Add(this._radioButtonGe4001);
			this._groupBoxGe.Controls.Add(this._checkBoxCardFormatGeCasi);
			resources.ApplyResources(this._groupBoxGe, "_groupBoxGe");
			this._groupBoxGe.Name = "_groupBoxGe";
			this._groupBoxGe.TabStop = false;
			// 
			// _radioButtonGe4002
			// 
			resources.ApplyResources(this._radioButtonGe4002, "_radioButtonGe4002");
			this._radioButtonGe4002.Checked = true;
			this._radioButtonGe4002.Name = "_radioButtonGe4002";
			this._radioButtonGe4002.TabStop = true;
			this._radioButtonGe4002.UseVisualStyleBackColor = true;
			// 
			// _radioButtonGe4001
			// 
			resources.ApplyResources(this._radioButtonGe4001, "_radioButtonGe4001");
			this._radioButtonGe4001.Name = "_radioButtonGe4001";
			this._radioButtonGe4001.TabStop = true;
			this._radioButtonGe4001.UseVisualStyleBackColor = true;
			// 
			// _checkBoxCardFormatGeCasi
			// 
			resources.ApplyResources(this._checkBoxCardFormatGeCasi, "_checkBoxCardFormatGeCasi");
			this._checkBoxCardFormatGeCasi.Name = "_checkBoxCardFormatGeCasi";
			this._checkBoxCardFormatGeCasi.UseVisualStyleBackColor = true;
			this._checkBoxCardFormatGeCasi.CheckedChanged += new System.EventHandler(this._checkBoxCardFormatGeCasi_CheckedChanged);
			// 
			// _checkBoxCardFormatAwid
			// 
			resources.ApplyResources(this._checkBoxCardFormatAwid, "_checkBoxCardFormatAwid");
			this._checkBoxCardFormatAwid.Name = "_checkBoxCardFormatAwid";
			this._checkBoxCardFormatAwid.UseVisualStyleBackColor = true;
			// 
			// _checkBoxCardFormatSchageHid
			// 
			resources.ApplyResources(this._checkBoxCardFormatSchageHid, "_checkBoxCardFormatSchageHid");
			this._checkBoxCardFormatSchageHid.Name = "_checkBoxCardFormatSchageHid";
			this._checkBoxCardFormatSchageHid.UseVisualStyleBackColor = true;
			// 
			// _textBoxPlaceholderValidator
			// 
			this._textBoxPlaceholderValidator.BorderStyle = System.Windows.Forms.BorderStyle.None;
			resources.ApplyResources(this._textBoxPlaceholderValidator, "_textBoxPlaceholderValidator");
			this._textBoxPlaceholderValidator.Name = "_textBoxPlaceholderValidator";
			// 
			// _groupBoxRelockProperties
			// 
			this._groupBoxRelockProperties.Controls.Add(this._numericRelockDelay);
			this._groupBoxRelockProperties.Controls.Add(this._checkBoxFirstCardUnlock);
			this._groupBoxRelockProperties.Controls.Add(this._labelRelockDelay);
			this._groupBoxRelockProperties.Controls.Add(this._checkBoxBeeper);
			resources.ApplyResources(this._groupBoxRelockProperties, "_groupBoxRelockProperties");
			this._groupBoxRelockProperties.Name = "_groupBoxRelockProperties";
			this._groupBoxRelockProperties.TabStop = false;
			// 
			// _numericRelockDelay
			// 
			resources.ApplyResources(this._numericRelockDelay, "_numericRelockDelay");
			this._numericRelockDelay.Maximum = new decimal(new int[] {
            30,
            0,
            0,
            0});
			this._numericRelockDelay.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
			this._numericRelockDelay.Name = "_numericRelockDelay";
			this._numericRelockDelay.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
			// 
			// _checkBoxFirstCardUnlock
			// 
			resources.ApplyResources(this._checkBoxFirstCardUnlock, "_checkBoxFirstCardUnlock");
			this._checkBoxFirstCardUnlock.Name = "_checkBoxFirstCardUnlock";
			this._checkBoxFirstCardUnlock.UseVisualStyleBackColor = true;
			// 
			// _labelRelockDelay
			// 
			resources.ApplyResources(this._labelRelockDelay, "_labelRelockDelay");
			this._labelRelockDelay.Name = "_labelRelockDelay";
			// 
			// _checkBoxBeeper
			// 
			resources.ApplyResources(this._checkBoxBeeper, "_checkBoxBeeper");
			this._checkBoxBeeper.Name = "_checkBoxBeeper";
			this._checkBoxBeeper.UseVisualStyleBackColor = true;
			// 
			// _numericAdaDelay
			// 
			resources.ApplyResources(this._numericAdaDelay, "_numericAdaDelay");
			this._numericAdaDelay.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
			this._numericAdaDelay.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
			this._numericAdaDelay.Name = "_numericAdaDelay";
			this._numericAdaDelay.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
			// 
			// _labelAdaDelay
			// 
			resources.ApplyResources(this._labelAdaDelay, "_labelAdaDelay");
			this._labelAdaDelay.Name = "_labelAdaDelay";
			// 
			// _groupBoxAdditionalSettings
			// 
			this._groupBoxAdditionalSettings.Controls.Add(this._checkBoxInvalidCardPresAudits);
			this._groupBoxAdditionalSettings.Controls.Add(this._checkBoxDoorPosition);
			this._groupBoxAdditionalSettings.Controls.Add(this._pnlReaderSense);
			this._groupBoxAdditionalSettings.Controls.Add(this._labelUpdateFrequency);
			this._groupBoxAdditionalSettings.Controls.Add(this._comboBoxUpdateFrequency);
			this._groupBoxAdditionalSettings.Controls.Add(this._numericAdaDelay);
			this._groupBoxAdditionalSettings.Controls.Add(this._numericHeldOpenDelay);
			this._groupBoxAdditionalSettings.Controls.Add(this._comboBoxBatteryFailureMode);
			this._groupBoxAdditionalSettings.Controls.Add(this._labelGmtRegion);
			this._groupBoxAdditionalSettings.Controls.Add(this._labelBatteryFailure);
			this._groupBoxAdditionalSettings.Controls.Add(this._comboBoxGmtRegion);
			this._groupBoxAdditionalSettings.Controls.Add(this._labelAdaDelay);
			this._groupBoxAdditionalSettings.Controls.Add(this._labelHeldOpenDelay);
			resources.ApplyResources(this._groupBoxAdditionalSettings, "_groupBoxAdditionalSettings");
			this._groupBoxAdditionalSettings.Name = "_groupBoxAdditionalSettings";
			this._groupBoxAdditionalSettings.TabStop = false;
			// 
			// _checkBoxDoorPosition
			// 
			resources.ApplyResources(this._checkBoxDoorPosition, "_checkBoxDoorPosition");
			this._checkBoxDoorPosition.Name = "_checkBoxDoorPosition";
			this._checkBoxDoorPosition.UseVisualStyleBackColor = true;
			this._checkBoxDoorPosition.CheckedChanged += new System.EventHandler(this._checkBoxDoorPosition_CheckedChanged);
			// 
			// _pnlReaderSense
			// 
			this._pnlReaderSense.Controls.Add(this._labelSensitivityNote);
			this._pnlReaderSense.Controls.Add(this._labelReaderSensitivity);
			this._pnlReaderSense.Controls.Add(this._comboReaderSensitivity);
			resources.ApplyResources(this._pnlReaderSense, "_pnlReaderSense");
			this._pnlReaderSense.Name = "_pnlReaderSense";
			// 
			// _labelSensitivityNote
			// 
			resources.ApplyResources(this._labelSensitivityNote, "_labelSensitivityNote");
			this._labelSensitivityNote.Name = "_labelSensitivityNote";
			// 
			// _labelReaderSensitivity
			// 
			resources.ApplyResources(this._labelReaderSensitivity, "_labelReaderSensitivity");
			this._labelReaderSensitivity.Name = "_labelReaderSensitivity";
			// 
			// _comboReaderSensitivity
			// 
			this._comboReaderSensitivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this._comboReaderSensitivity.FormattingEnabled = true;
			resources.ApplyResources(this._comboReaderSensitivity, "_comboReaderSensitivity");
			this._comboReaderSensitivity.Name = "_comboReaderSensitivity";
			// 
			// _labelUpdateFrequency
			// 
			resources.ApplyResources(this._labelUpdateFrequency, "_labelUpdateFrequency");
			this._labelUpdateFrequency.Name = "_labelUpdateFrequency";
			// 
			// _comboBoxUpdateFrequency
			// 
			this._comboBoxUpdateFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this._comboBoxUpdateFrequency.FormattingEnabled = true;
			resources.ApplyResources(this._comboBoxUpdateFrequency, "_comboBoxUpdateFrequency");
			this._comboBoxUpdateFrequency.Name = "_comboBoxUpdateFrequency";
			this._comboBoxUpdateFrequency.SelectedIndexChanged += new System.EventHandler(this._comboBoxUpdateFrequency_SelectedIndexChanged);
			// 
			// _numericHeldOpenDelay
			// 
			resources.ApplyResources(this._numericHeldOpenDelay, "_numericHeldOpenDelay");
			this._numericHeldOpenDelay.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
			this._numericHeldOpenDelay.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
			this._numericHeldOpenDelay.Name = "_numericHeldOpenDelay";
			this._numericHeldOpenDelay.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
			// 
			// _comboBoxBatteryFailureMode
			// 
			resources.ApplyResources(this._comboBoxBatteryFailureMode, "_comboBoxBatteryFailureMode");
			this._comboBoxBatteryFailureMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this._comboBoxBatteryFailureMode.FormattingEnabled = true;
			this._comboBoxBatteryFailureMode.Items.AddRange(new object[] {
            resources.GetString("_comboBoxBatteryFailureMode.Items"),
            resources.GetString("_comboBoxBatteryFailureMode.Items1"),
            resources.GetString("_comboBoxBatteryFailureMode.Items2")});
			this._comboBoxBatteryFailureMode.Name = "_comboBoxBatteryFailureMode";
			// 
			// _labelGmtRegion
			// 
			resources.ApplyResources(this._labelGmtRegion, "_labelGmtRegion");
			this._labelGmtRegion.Name = "_labelGmtRegion";
			// 
			// _labelBatteryFailure
			// 
			resources.ApplyResources(this._labelBatteryFailure, "_labelBatteryFailure");
			this._labelBatteryFailure.Name = "_labelBatteryFailure";
			// 
			// _comboBoxGmtRegion
			// 
			resources.ApplyResources(this._comboBoxGmtRegion, "_comboBoxGmtRegion");
			this._comboBoxGmtRegion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this._comboBoxGmtRegion.FormattingEnabled = true;
			this._comboBoxGmtRegion.Name = "_comboBoxGmtRegion";
			// 
			// _labelHeldOpenDelay
			// 
			resources.ApplyResources(this._labelHeldOpenDelay, "_labelHeldOpenDelay");
			this._labelHeldOpenDelay.Name = "_labelHeldOpenDelay";
			// 
			// _labelDeviceId
			// 
			resources.ApplyResources(this._labelDeviceId, "_labelDeviceId");
			this._labelDeviceId.Name = "_labelDeviceId";
			// 
			// _textBoxDeviceId
			// 
			this._textBoxDeviceId.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			resources.ApplyResources(this._textBoxDeviceId, "_textBoxDeviceId");
			this._textBoxDeviceId.Name = "_textBoxDeviceId";
			// 
			// _customValidatorDeviceId
			// 
			this._customValidatorDeviceId.ControlToValidate = this._textBoxDeviceId;
			resources.ApplyResources(this._customValidatorDeviceId, "_customValidatorDeviceId");
			this._customValidatorDeviceId.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorDeviceId_Validating);
			// 
			// _customValidatorCardFormats
			// 
			this._customValidatorCardFormats.ControlToValidate = this._textBoxPlaceholderValidator;
			resources.ApplyResources(this._customValidatorCardFormats, "_customValidatorCardFormats");
			this._customValidatorCardFormats.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorCardFormats_Validating);
			// 
			// _customValidatorHolidayCount
			// 
			this._customValidatorHolidayCount.ControlToValidate = this._checkedListBoxHolidays;
			resources.ApplyResources(this._customValidatorHolidayCount, "_customValidatorHolidayCount");
			this._customValidatorHolidayCount.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorHolidayCount_Validating);
			// 
			// _customValidatoTimeZoneCount
			// 
			this._customValidatoTimeZoneCount.ControlToValidate = this._checkedListBoxAutoUnlocks;
			resources.ApplyResources(this._customValidatoTimeZoneCount, "_customValidatoTimeZoneCount");
			this._customValidatoTimeZoneCount.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorAutoUnlockCount_Validating);
			// 
			// _labelNameOfDevice
			// 
			resources.ApplyResources(this._labelNameOfDevice, "_labelNameOfDevice");
			this._labelNameOfDevice.Name = "_labelNameOfDevice";
			// 
			// _labelDeviceName
			// 
			resources.ApplyResources(this._labelDeviceName, "_labelDeviceName");
			this._labelDeviceName.Name = "_labelDeviceName";
			// 
			// _tabPageAccessGroup
			// 
			this._tabPageAccessGroup.Controls.Add(this._ucFilterSearch);
			this._tabPageAccessGroup.Controls.Add(this._dataGridViewAccessGroups);
			this._tabPageAccessGroup.Controls.Add(this._labelAccessGroupInstructions);
			resources.ApplyResources(this._tabPageAccessGroup, "_tabPageAccessGroup");
			this._tabPageAccessGroup.Name = "_tabPageAccessGroup";
			this._tabPageAccessGroup.UseVisualStyleBackColor = true;
			// 
			// _ucFilterSearch
			// 
			this._ucFilterSearch.DefaultText = ResUI.___Search;
			this._ucFilterSearch.FontStyle = System.Drawing.FontStyle.Regular;
			resources.ApplyResources(this._ucFilterSearch, "_ucFilterSearch");
			this._ucFilterSearch.Name = "_ucFilterSearch";
			// 
			// _dataGridViewAccessGroups
			// 
			this._dataGridViewAccessGroups.AllowUserToAddRows = false;
			this._dataGridViewAccessGroups.AllowUserToDeleteRows = false;
			this._dataGridViewAccessGroups.AllowUserToResizeRows = false;
			this._dataGridViewAccessGroups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this._dataGridViewAccessGroups.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this._textBoxColumnAccessGroupId,
            this._textBoxColumnAccessGroupName,
            this._comboBoxColumnNdeTimeZone});
			resources.ApplyResources(this._dataGridViewAccessGroups, "_dataGridViewAccessGroups");
			this._dataGridViewAccessGroups.Name = "_dataGridViewAccessGroups";
			this._dataGridViewAccessGroups.RowHeadersVisible = false;
			this._dataGridViewAccessGroups.CurrentCellDirtyStateChanged += new System.EventHandler(this._dataGridViewAccessGroups_CurrentCellDirtyStateChanged);
			// 
			// _textBoxColumnAccessGroupId
			// 
			resources.ApplyResources(this._textBoxColumnAccessGroupId, "_textBoxColumnAccessGroupId");
			this._textBoxColumnAccessGroupId.Name = "_textBoxColumnAccessGroupId";
			// 
			// _textBoxColumnAccessGroupName
			// 
			this._textBoxColumnAccessGroupName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this._textBoxColumnAccessGroupName.FillWeight = 60F;
			resources.ApplyResources(this._textBoxColumnAccessGroupName, "_textBoxColumnAccessGroupName");
			this._textBoxColumnAccessGroupName.Name = "_textBoxColumnAccessGroupName";
			this._textBoxColumnAccessGroupName.ReadOnly = true;
			// 
			// _comboBoxColumnNdeTimeZone
			// 
			this._comboBoxColumnNdeTimeZone.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this._comboBoxColumnNdeTimeZone.FillWeight = 40F;
			resources.ApplyResources(this._comboBoxColumnNdeTimeZone, "_comboBoxColumnNdeTimeZone");
			this._comboBoxColumnNdeTimeZone.MaxDropDownItems = 100;
			this._comboBoxColumnNdeTimeZone.Name = "_comboBoxColumnNdeTimeZone";
			// 
			// _labelAccessGroupInstructions
			// 
			resources.ApplyResources(this._labelAccessGroupInstructions, "_labelAccessGroupInstructions");
			this._labelAccessGroupInstructions.Name = "_labelAccessGroupInstructions";
			// 
			// _comboBoxFunction
			// 
			this._comboBoxFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this._comboBoxFunction.FormattingEnabled = true;
			resources.ApplyResources(this._comboBoxFunction, "_comboBoxFunction");
			this._comboBoxFunction.Name = "_comboBoxFunction";
			// 
			// _labelFunction
			// 
			resources.ApplyResources(this._labelFunction, "_labelFunction");
			this._labelFunction.Name = "_labelFunction";
			// 
			// _checkBoxBlinkInterior
			// 
			resources.ApplyResources(this._checkBoxBlinkInterior, "_checkBoxBlinkInterior");
			this._checkBoxBlinkInterior.Name = "_checkBoxBlinkInterior";
			this._checkBoxBlinkInterior.UseVisualStyleBackColor = true;
			// 
			// _checkBoxPrivacyBlink
			// 
			resources.ApplyResources(this._checkBoxPrivacyBlink, "_checkBoxPrivacyBlink");
			this._checkBoxPrivacyBlink.Name = "_checkBoxPrivacyBlink";
			this._checkBoxPrivacyBlink.UseVisualStyleBackColor = true;
			// 
			// _groupBoxInteriorButtonOptions
			// 
			this._groupBoxInteriorButtonOptions.Controls.Add(this._comboBoxFunction);
			this._groupBoxInteriorButtonOptions.Controls.Add(this._checkBoxPrivacyBlink);
			this._groupBoxInteriorButtonOptions.Controls.Add(this._labelFunction);
			this._groupBoxInteriorButtonOptions.Controls.Add(this._checkBoxBlinkInterior);
			resources.ApplyResources(this._groupBoxInteriorButtonOptions, "_groupBoxInteriorButtonOptions");
			this._groupBoxInteriorButtonOptions.Name = "_groupBoxInteriorButtonOptions";
			this._groupBoxInteriorButtonOptions.TabStop = false;
			// 
			// _groupBoxRmruOptions
			// 
			this._groupBoxRmruOptions.Controls.Add(this._checkBoxBeeperRmru);
			this._groupBoxRmruOptions.Controls.Add(this._checkBoxBlinkInteriorRmru);
			resources.ApplyResources(this._groupBoxRmruOptions, "_groupBoxRmruOptions");
			this._groupBoxRmruOptions.Name = "_groupBoxRmruOptions";
			this._groupBoxRmruOptions.TabStop = false;
			// 
			// _checkBoxBeeperRmru
			// 
			resources.ApplyResources(this._checkBoxBeeperRmru, "_checkBoxBeeperRmru");
			this._checkBoxBeeperRmru.Name = "_checkBoxBeeperRmru";
			this._checkBoxBeeperRmru.UseVisualStyleBackColor = true;
			// 
			// _checkBoxBlinkInteriorRmru
			// 
			resources.ApplyResources(this._checkBoxBlinkInteriorRmru, "_checkBoxBlinkInteriorRmru");
			this._checkBoxBlinkInteriorRmru.Name = "_checkBoxBlinkInteriorRmru";
			this._checkBoxBlinkInteriorRmru.UseVisualStyleBackColor = true;
			// 
			// _checkBoxInvalidCardPresAudits
			// 
			resources.ApplyResources(this._checkBoxInvalidCardPresAudits, "_checkBoxInvalidCardPresAudits");
			this._checkBoxInvalidCardPresAudits.Name = "_checkBoxInvalidCardPresAudits";
			this._checkBoxInvalidCardPresAudits.UseVisualStyleBackColor = true;
			// 
			// NdeLockProperties
			// 
			resources.ApplyResources(this, "$this");
			this.Name = "NdeLockProperties";
			this._TabControlProperties.ResumeLayout(false);
			this._TabPageMain.ResumeLayout(false);
			this._TabPageMain.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
			this._tabPageHolidaySchedule.ResumeLayout(false);
			this._groupBoxAutoUnlock.ResumeLayout(false);
			this._groupBoxAutoUnlock.PerformLayout();
			this._groupBoxHolidays.ResumeLayout(false);
			this._groupBoxHolidays.PerformLayout();
			this._tabPageCardFormat.ResumeLayout(false);
			this._tabPageCardFormat.PerformLayout();
			this._groupBoxSmartCardFormats.ResumeLayout(false);
			this._groupBoxSmartCardFormats.PerformLayout();
			this._groupBoxProxFormats.ResumeLayout(false);
			this._groupBoxProxFormats.PerformLayout();
			this._groupBoxGe.ResumeLayout(false);
			this._groupBoxGe.PerformLayout();
			this._groupBoxRelockProperties.ResumeLayout(false);
			this._groupBoxRelockProperties.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._numericRelockDelay)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._numericAdaDelay)).EndInit();
			this._groupBoxAdditionalSettings.ResumeLayout(false);
			this._groupBoxAdditionalSettings.PerformLayout();
			this._pnlReaderSense.ResumeLayout(false);
			this._pnlReaderSense.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._numericHeldOpenDelay)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._customValidatorDeviceId)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._customValidatorCardFormats)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._customValidatorHolidayCount)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._customValidatoTimeZoneCount)).EndInit();
			this._tabPageAccessGroup.ResumeLayout(false);
			this._tabPageAccessGroup.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._dataGridViewAccessGroups)).EndInit();
			this._groupBoxInteriorButtonOptions.ResumeLayout(false);
			this._groupBoxInteriorButtonOptions.PerformLayout();
			this._groupBoxRmruOptions.ResumeLayout(false);
			this._groupBoxRmruOptions.PerformLayout();
			this.ResumeLayout(false);

		}


		/// <summary>
		/// Each box is checked when its bit is set in CardDataFormatFlag. Checking GeCasi fires its
		/// handler, which forces 4002 before the radios are set from the flag just after.
		/// </summary>
		private void LoadCurrentCardFomats()
		{
			_checkBoxCardFormatSchageHid.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.SchageHid) != 0;
			_checkBoxCardFormatAwid.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.Awid) != 0;
			_checkBoxCardFormatGeCasi.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.GeCasi16) != 0;
			_radioButtonGe4002.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.Ge4002) != 0;
			_radioButtonGe4001.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.Ge4001) != 0;
			// 4002 is forced unless the flag chose 4001 together with GeCasi. Example: GeCasi16
			// and Ge4001 set leaves 4001 checked; a flag with no GE bits gets 4002.
			if (!_radioButtonGe4001.Checked || !_checkBoxCardFormatGeCasi.Checked)
			{
				if (!_radioButtonGe4002.Checked)
				{
					_radioButtonGe4002.Checked = true;
				}
			}
			_checkBoxCardFormat14443UidCsn.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.Iso14443UidCsn) != 0;
			_checkBoxCardFormat14443SecureMifare.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.Iso14443SecureMifare) != 0;
			_checkBoxCardFormat14443SecureMifarePlus.Checked = (_engageLock.CardDataFormatFlag & (int)ConfigCard.CardDataFormats.Iso14443SecureMifarePlus) != 0;
			_checkBoxCardFormat14443Ev1Noc.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.Iso14443P4Ev1Noc) != 0;
			_checkBoxCardFormat15693UidCsn.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.Iso15693UidCsn) != 0;
			_checkBoxCardFormatIClass40BitUidCsn.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.IClass40BitUidCsn) != 0;
			_checkBoxCardFormatConfigCard.Checked = (_engageLock.CardDataFormatFlag & (int) ConfigCard.CardDataFormats.ConfigCard) != 0;
		}

		/// <summary>
		/// Config card returns that single bit and ignores everything else. Otherwise the chosen
		/// bits are OR'ed together. Example: SchageHid, 14443 UID/CSN and the 4002 radio give those
		/// three bits. A GE radio bit is added whenever its radio is checked, whether or not GeCasi
		/// is.
		/// </summary>
		private int GetUserSelectedCardformats()
		{
			if (_checkBoxCardFormatConfigCard.Checked)
			{
				return (int) ConfigCard.CardDataFormats.ConfigCard;
			}

			int formats = (int) ConfigCard.CardDataFormats.None;
			if (_checkBoxCardFormatSchageHid.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.SchageHid;
			}

			if (_checkBoxCardFormatAwid.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.Awid;
			}

			if (_checkBoxCardFormatGeCasi.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.GeCasi16;
			}

			if (_radioButtonGe4001.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.Ge4001;
			}

			if (_radioButtonGe4002.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.Ge4002;
			}

			if (_checkBoxCardFormat14443UidCsn.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.Iso14443UidCsn;
			}

			if (_checkBoxCardFormat14443SecureMifare.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.Iso14443SecureMifare;
			}

			if (_checkBoxCardFormat14443SecureMifarePlus.Checked)
			{
				formats |= (int)ConfigCard.CardDataFormats.Iso14443SecureMifarePlus;
			}

			if (_checkBoxCardFormat14443Ev1Noc.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.Iso14443P4Ev1Noc;
			}

			if (_checkBoxCardFormat15693UidCsn.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.Iso15693UidCsn;
			}

			if (_checkBoxCardFormatIClass40BitUidCsn.Checked)
			{
				formats |= (int) ConfigCard.CardDataFormats.IClass40BitUidCsn;
			}
		
			return formats;
		}

		/// <summary>
		/// Binding a new DataSource resets all check marks, so callers pass in the ids to re-check.
		/// Only holidays the user may view are listed; selected ids not found are skipped silently.
		/// Because SetItemChecked fires the ItemCheck cap, at most 32 of them end up checked.
		/// </summary>
		private void LoadHolidays(List<short> selectedHolidayList)
		{
			var activeHolidays = NdeHoliday.GetAllNdeHolidays().Where(s => GroupSecurity.UserHasObjectPermission(s.Node_ID, typeof(NdeHoliday).ToString(), AccessPermissionType.View)).ToList();
			_checkedListBoxHolidays.DataSource = activeHolidays;
			_checkedListBoxHolidays.DisplayMember = "Name";

			if (selectedHolidayList == null || !selectedHolidayList.Any())
			{
				return;
			}

			foreach (var selectedNdeHolidayId in selectedHolidayList)
			{
				// Items are matched by Node_ID, and IndexOf gives the position SetItemChecked
				// needs.
				var holiday = _checkedListBoxHolidays.Items.Cast<NdeHoliday>().FirstOrDefault(s => s.Node_ID == selectedNdeHolidayId);
				if (holiday == null)
				{
					continue;
				}
				_checkedListBoxHolidays.SetItemChecked(_checkedListBoxHolidays.Items.IndexOf(holiday), true);
			}
		}

		/// <summary>
		/// Same pattern as LoadHolidays for auto-unlock time zones, where the ItemCheck cap allows
		/// at most 8 checked items during load.
		/// </summary>
		private void LoadTimeZones(List<short> selectedTimezoneList)
		{
			var activeTimeZones = NdeTimeZone.GetAllNdeTimeZones().Where(s => GroupSecurity.UserHasObjectPermission(s.Node_ID, typeof(NdeTimeZone).ToString(), AccessPermissionType.View)).ToList();
			_checkedListBoxAutoUnlocks.DataSource = activeTimeZones;
			_checkedListBoxAutoUnlocks.DisplayMember = "Name";

			if (selectedTimezoneList == null || !selectedTimezoneList.Any())
			{
				return;
			}

			foreach (var selectedTimezoneId in selectedTimezoneList)
			{
				var ndeTz = _checkedListBoxAutoUnlocks.Items.Cast<NdeTimeZone>().FirstOrDefault(s => s.Node_ID == selectedTimezoneId);
				if (ndeTz == null)
				{
					continue;
				}
				_checkedListBoxAutoUnlocks.SetItemChecked(_checkedListBoxAutoUnlocks.Items.IndexOf(ndeTz), true);
			}
		}

		private void _buttonCheckAllHolidays_Click(object sender, EventArgs e)
		{
			SetHolidayListCheckedState(true); 
		}

		private void _buttonUnCheckAllHolidays_Click(object sender, EventArgs e)
		{
			SetHolidayListCheckedState(false);
		}

		private void _buttonCheckAllAutoUnlocks_Click(object sender, EventArgs e)
		{
			SetTimeZoneListCheckedState(true);
		}

		private void _buttonUnCheckAllAutoUnlocks_Click(object sender, EventArgs e)
		{
			SetTimeZoneListCheckedState(false);
		}

		/// <summary>
		/// ItemCheck is detached while looping, so "check all" bypasses the 32 cap; the count
		/// validator then rejects more than 32 on OK. The label is recounted once at the end.
		/// </summary>
		private void SetHolidayListCheckedState(bool isChecked)
		{
			_checkedListBoxHolidays.ItemCheck -= _checkedListBoxHolidays_ItemCheck;
			for (int i = 0; i < _checkedListBoxHolidays.Items.Count; i++)
			{
				_checkedListBoxHolidays.SetItemChecked(i, isChecked);
			}
			_checkedListBoxHolidays.ItemCheck += _checkedListBoxHolidays_ItemCheck;
			_labelHolidaysSelected.Text = _checkedListBoxHolidays.CheckedItems.Count.ToString();
		}

		/// <summary>
		/// Same as SetHolidayListCheckedState with the 8-item limit, which
		/// _customValidatoTimeZoneCount enforces afterwards.
		/// </summary>
		private void SetTimeZoneListCheckedState(bool isChecked)
		{
			_checkedListBoxAutoUnlocks.ItemCheck -= _checkedListBoxAutoUnlocks_ItemCheck;
			for (int i = 0; i < _checkedListBoxAutoUnlocks.Items.Count; i++)
			{
				_checkedListBoxAutoUnlocks.SetItemChecked(i, isChecked);
			}
			_checkedListBoxAutoUnlocks.ItemCheck += _checkedListBoxAutoUnlocks_ItemCheck;
			_labelAutoUnlocksSelected.Text = _checkedListBoxAutoUnlocks.CheckedItems.Count.ToString();
		}

		/// <summary>
		/// Two failure cases share one validator and switch its message. Blank input asks for the
		/// serial number. An id already used by another lock fails; the comparison ignores case,
		/// and the text box is forced to upper case anyway.
		/// </summary>
		[SuppressMessage("Reliability", "CA2000:Dispose objects before losing scope", Justification = "Generated code.")]
		private void _customValidatorDeviceId_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				if (_textBoxDeviceId.Text.Trim() == string.Empty)
				{	
					e.Valid = false;		
					_customValidatorDeviceId.ErrorMessage = Resources.NdeLockProperties__customValidatorDeviceId_Validating_Please_enter_the_serial_number_of_the_lock;
				}
				else if (GetUsedDeviceIds().Any(s => string.Equals(s, _textBoxDeviceId.Text.Trim(), StringComparison.OrdinalIgnoreCase)))
				{
					e.Valid = false;
					_customValidatorDeviceId.ErrorMessage = Resources.NdeLockProperties__customValidatorDeviceId_Validating_The_device_ID_entered_is_already_in_use_by_another_NDE_Lock_in_PremiSys;
				}
			} 
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Passes when at least one format box is checked, config card included; the GE radio
		/// buttons do not count.
		/// </summary>
		private void _customValidatorCardFormats_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				if (!_checkBoxCardFormatConfigCard.Checked &&
					!_checkBoxCardFormatSchageHid.Checked &&
					!_checkBoxCardFormatAwid.Checked &&
					!_checkBoxCardFormatGeCasi.Checked &&
					!_checkBoxCardFormat14443UidCsn.Checked &&
					!_checkBoxCardFormat14443SecureMifare.Checked &&
					!_checkBoxCardFormat14443SecureMifarePlus.Checked &&
					!_checkBoxCardFormat14443Ev1Noc.Checked &&
					!_checkBoxCardFormat15693UidCsn.Checked &&
					!_checkBoxCardFormatIClass40BitUidCsn.Checked)
				{
					e.Valid = false;
				}
			} 
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Only the first failing check is shown: device id (main tab) first, then card formats,
		/// then either list count (holiday schedule tab).
		/// </summary>
		protected override void SelectTabInError()
		{
			if (!_customValidatorDeviceId.IsValid)
			{
				_TabControlProperties.SelectedTab = _TabPageMain;
			}
			else if (!_customValidatorCardFormats.IsValid)
			{
				_TabControlProperties.SelectedTab = _tabPageCardFormat;
			}
			else if (!_customValidatoTimeZoneCount.IsValid || !_customValidatorHolidayCount.IsValid)
			{
				_TabControlProperties.SelectedTab = _tabPageHolidaySchedule;
			}
		}

		/// <summary>
		/// A right-click selects the item under the pointer; over empty space IndexFromPoint
		/// returns -1, which clears the selection and disables Edit.
		/// </summary>
		private void _checkedListBoxHolidays_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				_checkedListBoxHolidays.SelectedIndex = _checkedListBoxHolidays.IndexFromPoint(e.X, e.Y);
			}
			_toolStripMenuHolidayEdit.Enabled = _checkedListBoxHolidays.SelectedItem != null;
			_toolStripMenuHolidayCreate.Enabled = _ndeHolidayCollection != null;
		}

		private void _checkedListBoxAutoUnlocks_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				_checkedListBoxAutoUnlocks.SelectedIndex = _checkedListBoxAutoUnlocks.IndexFromPoint(e.X, e.Y);
			}
			_toolStripMenuAutoUnlockEdit.Enabled = _checkedListBoxAutoUnlocks.SelectedItem != null;
			_toolStripMenuAutoUnlockCreate.Enabled = _ndeTimeZoneCollection != null;
		}

		/// <summary>
		/// The menu can still be clicked with nothing selected, so the null check guards the cast.
		/// </summary>
		private void ToolStripMenuHolidayEditOnClick(object sender, EventArgs eventArgs)
		{
			if (_checkedListBoxHolidays.SelectedItem == null)
			{
				return;
			}

			EditHoliday(((NdeHoliday) _checkedListBoxHolidays.SelectedItem).Node_ID);
		}

		private void ToolStripMenuHolidayCreateOnClick(object sender, EventArgs eventArgs)
		{
			CreateHoliday();
		}

		private void ToolStripMenuAutoUnlockEditOnClick(object sender, EventArgs eventArgs)
		{
			if (_checkedListBoxAutoUnlocks.SelectedItem == null)
			{
				return;
			}

			EditTimeZone(((NdeTimeZone) _checkedListBoxAutoUnlocks.SelectedItem).Node_ID);
		}

		private void ToolStripMenuAutoUnlockCreateOnClick(object sender, EventArgs eventArgs)
		{
			CreateTimeZone();
		}

		/// <summary>
		/// Opens the holiday's own dialog on a fresh instance loaded by id. Only after OK is the
		/// list rebound, with the current checks carried over so renamed entries show their new
		/// names.
		/// </summary>
		private void EditHoliday(short holidayId)
		{
			if (holidayId == -1)
			{
				return;
			}
			if (!GroupSecurity.UserHasObjectPermission(holidayId, typeof(NdeHoliday).ToString(), AccessPermissionType.View))
			{
				MessageBox.Show(ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_, ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			var holiday = new NdeHoliday(holidayId);
			var result = holiday.PropertiesDialog(_MasterImageList, false);

			if (result != DialogResult.OK)
			{
				return;
			}

			var selectedHolidays = _checkedListBoxHolidays.CheckedItems.Cast<NdeHoliday>().Select(x => x.Node_ID).ToList();
			LoadHolidays(selectedHolidays);
		}

		/// <summary>
		/// A new child is added to the shared collection first. Cancel removes and deletes it so no
		/// half-made holiday remains, and OK rebinds the list keeping current checks.
		/// IDDataException is rethrown unchanged with its stack; other errors are wrapped as
		/// add-child failures.
		/// </summary>
		private void CreateHoliday()
		{
			if (_ndeHolidayCollection == null)
			{
				return;
			}

			try
			{
				AccessBO newBoInstance = (AccessBO)_ndeHolidayCollection.AddChild();
				if (newBoInstance == null)
				{
					return;
				}

				var result = newBoInstance.PropertiesDialog(_LabelImage.ImageList, true);
				if (result == DialogResult.Cancel)
				{
					_ndeHolidayCollection.RemoveChild(newBoInstance);
					newBoInstance.Delete();
				}
				else if (result == DialogResult.OK)
				{
					var selectedHolidays = _checkedListBoxHolidays.CheckedItems.Cast<NdeHoliday>().Select(x => x.Node_ID).ToList();
					LoadHolidays(selectedHolidays);
				}
			}
			catch (IDDataException exception)
			{
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw;
				}
			}
			catch (Exception x)
			{
				x.WriteToTrace();
				AccessAddChildException exception = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, x);
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw exception;
				}
			}
		}

		/// <summary>
		/// Besides reloading the auto-unlock list, this refreshes every grid combo, passing the
		/// grid's current assignments so the user's unsaved choices survive a rename.
		/// </summary>
		private void EditTimeZone(short timeZoneId)
		{
			if (timeZoneId == -1)
			{
				return;
			}
			if (!GroupSecurity.UserHasObjectPermission(timeZoneId, typeof(NdeTimeZone).ToString(), AccessPermissionType.View))
			{
				MessageBox.Show(ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_, ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			var ndeTimeZone = new NdeTimeZone(timeZoneId);
			var result = ndeTimeZone.PropertiesDialog(_MasterImageList, false);
			if (result != DialogResult.OK)
			{
				return;
			}

			var selectedTimeZones = _checkedListBoxAutoUnlocks.CheckedItems.Cast<NdeTimeZone>().Select(x => x.Node_ID).ToList();
			LoadTimeZones(selectedTimeZones);

			RefreshAccessGroupTimeZones(GetAccessGroupAssignmentsFromGrid());
		}

		/// <summary>
		/// Mirrors CreateHoliday for time zones; after OK it also rebuilds the grid combos so the
		/// new time zone becomes selectable.
		/// </summary>
		private void CreateTimeZone()
		{
			if (_ndeTimeZoneCollection == null)
			{
				return;
			}

			try
			{
				AccessBO newBoInstance = (AccessBO)_ndeTimeZoneCollection.AddChild();
				if (newBoInstance == null)
				{
					return;
				}

				var result = newBoInstance.PropertiesDialog(_LabelImage.ImageList, true);
				if (result == DialogResult.Cancel)
				{
					_ndeTimeZoneCollection.RemoveChild(newBoInstance);
					newBoInstance.Delete();
				}
				else if (result == DialogResult.OK)
				{
					var selectedTimeZones = _checkedListBoxAutoUnlocks.CheckedItems.Cast<NdeTimeZone>().Select(x => x.Node_ID).ToList();
					LoadTimeZones(selectedTimeZones);

					RefreshAccessGroupTimeZones(GetAccessGroupAssignmentsFromGrid());
				}
			}
			catch (IDDataException exception)
			{
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw;
				}
			}
			catch (Exception x)
			{
				x.WriteToTrace();
				AccessAddChildException exception = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, x);
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw exception;
				}
			}
		}

		/// <summary>
		/// Collections come from the first open ConfigHW form after it is refreshed. If that form
		/// or either collection is missing, both fields stay as they were and creating is disabled.
		/// </summary>
		private void GetNdeCollections()
		{
			var activeForm = Application.OpenForms.OfType<ConfigHW>().FirstOrDefault();

			if (activeForm == null)
			{
				return;
			}

			activeForm.RefreshNdeHardwareCollections();

			if (activeForm.NdeHolidayCollection == null ||
				activeForm.NdeTimeZoneCollection == null)
			{
				return;
			}

			_ndeHolidayCollection = (NdeHolidayCollection) activeForm.NdeHolidayCollection.AccessCollectionLink;
			_ndeTimeZoneCollection = (NdeTimeZoneCollection) activeForm.NdeTimeZoneCollection.AccessCollectionLink;
		}

		/// <summary>
		/// ItemCheck fires before the state changes, so CheckedItems still excludes this item and
		/// the count is adjusted by one. Example: with 32 checked, checking another gives 33, so
		/// the change is refused and the label stays 32.
		/// </summary>
		private void _checkedListBoxHolidays_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			var checkedCount = _checkedListBoxHolidays.CheckedItems.Count + (e.NewValue == CheckState.Checked ? 1 : -1);
			if (e.NewValue == CheckState.Checked && checkedCount > 32)
			{
				e.NewValue = CheckState.Unchecked;
				_labelHolidaysSelected.Text = _checkedListBoxHolidays.CheckedItems.Count.ToString();
				return;
			}
			_labelHolidaysSelected.Text = checkedCount.ToString();
		}

		/// <summary>
		/// Same adjustment with a limit of 8: the ninth check is turned back to Unchecked.
		/// </summary>
		private void _checkedListBoxAutoUnlocks_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			var checkedCount = _checkedListBoxAutoUnlocks.CheckedItems.Count + (e.NewValue == CheckState.Checked ? 1 : -1);
			if (e.NewValue == CheckState.Checked && checkedCount > 8)
			{
				e.NewValue = CheckState.Unchecked;
				_labelAutoUnlocksSelected.Text = _checkedListBoxAutoUnlocks.CheckedItems.Count.ToString();
				return;
			}
			_labelAutoUnlocksSelected.Text = checkedCount.ToString();
		}

		/// <summary>
		/// Second guard for paths that skip the ItemCheck cap, such as the check-all button.
		/// </summary>
		private void _customValidatorHolidayCount_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				if (_checkedListBoxHolidays.CheckedItems.Count > 32)
				{
					e.Valid = false;
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Wired to _customValidatoTimeZoneCount; same role as the holiday count validator with the
		/// limit of 8.
		/// </summary>
		private void _customValidatorAutoUnlockCount_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				if (_checkedListBoxAutoUnlocks.CheckedItems.Count > 8)
				{
					e.Valid = false;
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Queries on each validation for readers whose Reader_Cfg_ID is 13 and that have a
		/// non-empty identifier, excluding this lock's own row (ACR_ID equal to its Node_ID).
		/// </summary>
		private List<string> GetUsedDeviceIds()
		{
			using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				return ctx.AccessControlReaders.Where(s => s.Reader_Cfg_ID == 13 &&  
				                                            s.LockIdentifier != null &&
				                                            s.LockIdentifier != string.Empty && 
				                                            s.ACR_ID != _engageLock.Node_ID)
												  .Select(s=>s.LockIdentifier).ToList();
			}
		}

		/// <summary>
		/// Both branches reset the choice to 4002, so toggling GeCasi drops a 4001 choice; the
		/// radios are shown only while GeCasi is checked.
		/// </summary>
		private void _checkBoxCardFormatGeCasi_CheckedChanged(object sender, EventArgs e)
		{
			if (_checkBoxCardFormatGeCasi.Checked)
			{
				_radioButtonGe4002.Checked = true;
				_radioButtonGe4001.Visible = true;
				_radioButtonGe4002.Visible = true;
			}
			else
			{
				_radioButtonGe4002.Checked = true;
				_radioButtonGe4001.Visible = false;
				_radioButtonGe4002.Visible = false;
			}
		}

		/// <summary>
		/// UID/CSN excludes the three secure 14443 formats, and each of those clears UID/CSN. The
		/// handlers act only on becoming checked, so the cascade ends after one step.
		/// </summary>
		private void _checkBoxCardFormat14443UidCsn_CheckedChanged(object sender, EventArgs e)
		{
			if (_checkBoxCardFormat14443UidCsn.Checked)
			{
				_checkBoxCardFormat14443SecureMifare.Checked = false;
				_checkBoxCardFormat14443SecureMifarePlus.Checked = false;
				_checkBoxCardFormat14443Ev1Noc.Checked = false;
			}
		}

		private void _checkBoxCardFormat14443SecureMifare_CheckedChanged(object sender, EventArgs e)
		{
			if (_checkBoxCardFormat14443SecureMifare.Checked)
			{
				_checkBoxCardFormat14443UidCsn.Checked = false;
			}
		}

		private void _checkBoxCardFormat14443SecureMifarePlus_CheckedChanged(object sender, EventArgs e)
		{
			if (_checkBoxCardFormat14443SecureMifarePlus.Checked)
			{
				_checkBoxCardFormat14443UidCsn.Checked = false;
			}
		}

		private void _checkBoxCardFormat14443Ev1Noc_CheckedChanged(object sender, EventArgs e)
		{
			if (_checkBoxCardFormat14443Ev1Noc.Checked)
			{
				_checkBoxCardFormat14443UidCsn.Checked = false;
			}
		}

		/// <summary>
		/// Items are boxed enum values in the order Normal, High, Low.
		/// </summary>
		private void LoadReaderSensitivityOptions()
		{
			_comboReaderSensitivity.Items.Clear();
			_comboReaderSensitivity.Items.Add(EngageReaderSensitivity.Normal);
			_comboReaderSensitivity.Items.Add(EngageReaderSensitivity.High);
			_comboReaderSensitivity.Items.Add(EngageReaderSensitivity.Low);
		}

		/// <summary>
		/// Offers once, twice or three times a day. A stored value outside these gets its own extra
		/// option. Example: a stored 4 appends a fourth entry labelled with 4 and value 4. The
		/// handler is detached during binding so no warning appears.
		/// </summary>
		private void LoadLockFrequencyOptions()
		{
			var options = new List<Tuple<string, short>>
			{
				new Tuple<string, short>(Resources.NdeLockProperties_LoadLockFrequencyOptions_One_time_a_day, 1),
				new Tuple<string, short>(Resources.NdeLockProperties_LoadLockFrequencyOptions_Two_times_a_day, 2),
				new Tuple<string, short>(Resources.NdeLockProperties_LoadLockFrequencyOptions_Three_times_a_day, 3),
			};

			// a non standard value was found in the db, so we add a special option for that value.
			if (options.All(s=>s.Item2 != _engageLock.UpdateFequency))
			{
				options.Add(new Tuple<string, short>(_engageLock.UpdateFequency + Resources.NdeLockProperties_LoadLockFrequencyOptions__times_a_day, _engageLock.UpdateFequency));
			}

			_comboBoxUpdateFrequency.SelectedIndexChanged -= _comboBoxUpdateFrequency_SelectedIndexChanged;
			_comboBoxUpdateFrequency.DataSource = options;
			_comboBoxUpdateFrequency.DisplayMember = "item1";
			_comboBoxUpdateFrequency.ValueMember = "item2";
			_comboBoxUpdateFrequency.SelectedItem = _comboBoxUpdateFrequency.Items.Cast<Tuple<string, short>>().FirstOrDefault(s => s.Item2 == _engageLock.UpdateFequency);
			_comboBoxUpdateFrequency.SelectedIndexChanged += _comboBoxUpdateFrequency_SelectedIndexChanged;
		}

		private void LoadLockFunctionOptions(EngageLeLockModel model, short engageLockEngageType)
		{
			LoadLockFunctionOptions(model, engageLockEngageType, _comboBoxFunction);
		}

		/// <summary>
		/// Storeroom (1) is always offered; Apartment/Office models add Privacy (6), Office (3) and
		/// Apartment (5). A stored type missing from the list leaves nothing selected, which
		/// LoadControls then fills with index 0.
		/// </summary>
		private static void LoadLockFunctionOptions(EngageLeLockModel model, short engageLockEngageType, ComboBox comboBoxFunction)
		{
			var options = new List<Tuple<string, short>>
			{
				Tuple.Create("Storeroom", (short)1)
			};

			if (model == EngageLeLockModel.ApartmentOfficeLockOne || model == EngageLeLockModel.ApartmentOfficeLockTwo)
			{
				options.Add(Tuple.Create("Privacy", (short)6));
				options.Add(Tuple.Create("Office", (short)3));
				options.Add(Tuple.Create("Apartment", (short)5));
			}


			comboBoxFunction.DataSource = options;
			comboBoxFunction.DisplayMember = "item1";
			comboBoxFunction.ValueMember = "item2";
			comboBoxFunction.SelectedItem = comboBoxFunction.Items.Cast<Tuple<string, short>>().FirstOrDefault(s => s.Item2 == engageLockEngageType);
		}

		/// <summary>
		/// Fires only on user changes after load; any value above once a day shows the warning, but
		/// the choice is kept.
		/// </summary>
		private void _comboBoxUpdateFrequency_SelectedIndexChanged(object sender, EventArgs e)
		{
			if ((short)_comboBoxUpdateFrequency.SelectedValue > 1)
			{
				MessageBox.Show(Resources.NdeLockProperties__comboBoxUpdateFrequency_SelectedIndexChanged_, Resources.NdeLockProperties__comboBoxUpdateFrequency_SelectedIndexChanged_Sync_Frequency, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}

		private void _checkBoxCardFormatConfigCard_CheckedChanged(object sender, EventArgs e)
		{
			EnableStandardCardFormats(!_checkBoxCardFormatConfigCard.Checked);
		}

		/// <summary>
		/// Disabling clears every standard format and resets GE to 4002, so none stays set behind a
		/// config card; turning the formats back on restores nothing.
		/// </summary>
		private void EnableStandardCardFormats(bool isEnabled)
		{
			_groupBoxProxFormats.Enabled = isEnabled;
			_groupBoxSmartCardFormats.Enabled = isEnabled;

			if (isEnabled)
			{
				return;
			}

			// clear all formats when disabling them so that none are accidentally set for config card
			_checkBoxCardFormatSchageHid.Checked = false;
			_checkBoxCardFormatAwid.Checked = false;
			_checkBoxCardFormatGeCasi.Checked = false;
			_radioButtonGe4002.Checked = true;
			_radioButtonGe4001.Checked = false;
			_checkBoxCardFormat14443UidCsn.Checked = false;
			_checkBoxCardFormat14443SecureMifare.Checked = false;
			_checkBoxCardFormat14443SecureMifarePlus.Checked = false;
			_checkBoxCardFormat14443Ev1Noc.Checked = false;
			_checkBoxCardFormat15693UidCsn.Checked = false;
			_checkBoxCardFormatIClass40BitUidCsn.Checked = false;
		}

		/// <summary>
		/// If no access group passes the collection-level view check, the grid stays empty.
		/// Otherwise one row is added per viewable group, and the time-zone combos are filled from
		/// the lock's stored dictionary.
		/// </summary>
		private void PopulateAccessGroupGrid()
		{
			_dataGridViewAccessGroups.Rows.Clear();
			using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				var accessGroupVisibility = ctx.Nodes.Where(s =>  s.NameSpace_ID == NameSpaces.AccessGroup).Select(s=>s.Node_ID).ToList();
				if (!accessGroupVisibility.Any(s => GroupSecurity.UserHasObjectPermission(s, typeof (AccessGroupGlobalCollection).ToString(), AccessPermissionType.View)))
				{
					return;
				}

				var accessGroups = ctx.Nodes.Where(s => s.NameSpace_ID == NameSpaces.AccessGroup)
											.Select(s => new {s.Node_ID, s.Name}).ToList()
											.Where(s => GroupSecurity.UserHasObjectPermission(s.Node_ID, typeof(AccessGroupGlobal).ToString(), AccessPermissionType.View)).ToList();
				foreach (var accessGroup in accessGroups)
				{
					// Rows.Add already fills the id and name columns; the next two lines assign
					// the same values again by column index.
					_dataGridViewAccessGroups.Rows.Add(accessGroup.Node_ID, accessGroup.Name);
					_dataGridViewAccessGroups.Rows[_dataGridViewAccessGroups.RowCount - 1].Cells[_textBoxColumnAccessGroupId.Index].Value = accessGroup.Node_ID;
					_dataGridViewAccessGroups.Rows[_dataGridViewAccessGroups.RowCount - 1].Cells[_textBoxColumnAccessGroupName.Index].Value = accessGroup.Name;
				}

				RefreshAccessGroupTimeZones(_engageLock.AccessGroupTimeZoneDictionary);
			}
		}

		/// <summary>
		/// Each row's selected name is mapped back to an id through the first match in
		/// _ndeTimeZoneList. Rows at the sentinel, or whose name no longer matches, are skipped.
		/// The id cell is cast straight to short because PopulateAccessGroupGrid stored the short
		/// Node_ID.
		/// </summary>
		private Dictionary<short, short> GetAccessGroupAssignmentsFromGrid()
		{
			var accessGroupAssignments = new Dictionary<short, short>();
			foreach (DataGridViewRow row in _dataGridViewAccessGroups.Rows)
			{
				var comboBoxCellValue = (string) ((DataGridViewComboBoxCell) row.Cells[_comboBoxColumnNdeTimeZone.Index]).Value;
				if (comboBoxCellValue == Unassigned)
				{
					continue;
				}
				var ndeTimeZone = _ndeTimeZoneList.FirstOrDefault(s => s.Item2 == comboBoxCellValue);
				if (ndeTimeZone == null)
				{
					continue;
				}
				var cell = (DataGridViewTextBoxCell)row.Cells[_textBoxColumnAccessGroupId.Index];
				accessGroupAssignments.Add((short)cell.Value, ndeTimeZone.Item1);
			}
			return accessGroupAssignments;
		}

		/// <summary>
		/// Commits combo edits at once, so the cell Value already holds the new choice when
		/// GetControls or a refresh reads the grid.
		/// </summary>
		private void _dataGridViewAccessGroups_CurrentCellDirtyStateChanged(object sender, EventArgs e)
		{
			_dataGridViewAccessGroups.CommitEdit(DataGridViewDataErrorContexts.Commit);
		}

		/// <summary>
		/// Reloads viewable NDE time zones from the database and rebuilds every row's combo as the
		/// sentinel followed by the names, starting at the sentinel. Assignments given as group id
		/// to time-zone id then select the matching name. Example: {5: 12}, with 12 named Night,
		/// sets group 5's cell to Night; a zone no longer viewable leaves the sentinel.
		/// </summary>
		private void RefreshAccessGroupTimeZones(Dictionary<short, short> currentTimeZoneAssignments = null)
		{
			using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				_ndeTimeZoneList = ctx.Nodes.Where(s => s.NameSpace_ID == NameSpaceIdEnum.NdeTimeZone)
					.Select(s => new Tuple<short, string>(s.Node_ID, s.Name)).ToList()
					.Where(s => GroupSecurity.UserHasObjectPermission(s.Item1, typeof(NdeTimeZone).ToString(), AccessPermissionType.View)).ToList();
			}

			foreach (DataGridViewRow row in _dataGridViewAccessGroups.Rows)
			{
				var cell = (DataGridViewComboBoxCell)row.Cells[_comboBoxColumnNdeTimeZone.Index];
				cell.Items.Clear();
				cell.Items.Add(Unassigned);
				foreach (var ndeTimeZone in _ndeTimeZoneList)
				{
					cell.Items.Add(ndeTimeZone.Item2);
				}
				cell.Value = Unassigned;

				if (currentTimeZoneAssignments != null && currentTimeZoneAssignments.Any())
				{
					short accessGroupId = Int16.Parse(((DataGridViewTextBoxCell)row.Cells[_textBoxColumnAccessGroupId.Index]).Value.ToString());
					var timeZoneId = currentTimeZoneAssignments.Keys.Any(s => s == accessGroupId) ? (int)currentTimeZoneAssignments.FirstOrDefault(s => s.Key == accessGroupId && s.Value != -1).Value : -1;
					if (timeZoneId != -1)
					{
						var timeZone = _ndeTimeZoneList.FirstOrDefault(s => s.Item1 == timeZoneId);
						if (timeZone != null)
						{
							cell.Value = cell.Items.Cast<string>().FirstOrDefault(s => s == timeZone.Item2);
						}
					}
				}
			}
		}

		/// <summary>
		/// The handler detaches itself so its own changes do not recurse. Unchecking is reverted at
		/// once and only made final after the user answers Yes; checking needs no confirmation.
		/// </summary>
		private void _checkBoxDoorPosition_CheckedChanged(object sender, EventArgs e)
		{
			_checkBoxDoorPosition.CheckedChanged -= _checkBoxDoorPosition_CheckedChanged;
			if (!_checkBoxDoorPosition.Checked)
			{
				_checkBoxDoorPosition.Checked = true;
				var result = MessageBox.Show(Resources.NdeLockProperties__checkBoxDoorPosition_CheckedChanged_WARNING__Turning_off_this_option_will_disable_the_notification_of_Door_Forced_alerts_in_the_lock__Do_you_wish_to_continue_, Resources.NdeLockProperties__checkBoxDoorPosition_CheckedChanged_Door_Position_Setting, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation);
				if (result == DialogResult.Yes)
				{
					_checkBoxDoorPosition.Checked = false;
				}
			}
			_checkBoxDoorPosition.CheckedChanged += _checkBoxDoorPosition_CheckedChanged;
		}
	}
}
