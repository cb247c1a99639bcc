/*
 * Builds a card-editing dialog and prepares it before it is shown. The parameterless constructor
 * creates the designer controls, styles both filter-search boxes, sets the help file path and
 * unmasks the PIN box for one role. The editing constructor chains to it, stores the card, image
 * list and entry settings, then picks the active tab set and the card-number validator target from
 * the product edition. Only after that does it run SetupFields and SetupDialog. The read-only
 * overload runs that whole chain before it stores its flag, and DisplayCardNumberOnly hides the
 * card data row and pulls the later controls up to fill the gap.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Security.Principal;
using System.Threading;
using System.Timers;
using System.Windows.Forms;
using System.ComponentModel;
using TelmeVan.AccessUI.CredentialCommands;
using TelmeVan.AccessUI.Objects;
using TelmeVan.BusinessObject;
using TelmeVan.BusinessObject.Designer;
using TelmeVan.CustomValidation;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Access;
using TelmeVan.Premisys.Access.Objects;
using TelmeVan.Premisys.Communication;
using TelmeVan.Premisys.Controls;
using TelmeVan.Premisys.Controls.Premisys;
using TelmeVan.Premisys.WiegandFormats;
using TelmeVan.Premisys.Lputils;
using TelmeVan.Utilities;
using TelmeVan.Common;
using TelmeVan.AccessUI.LocksAccess;
using TelmeVan.Core;
using TelmeVan.Report;
using TelmeVan.PluginManager.Shared.InterModuleEvents.AccessUI;
using TelmeVan.AccessUI.AccessUIInterModuleEventLocal;
using TelmeVan.AccessUI.UIHelpers;
using Label = System.Windows.Forms.Label;
using GroupBox = System.Windows.Forms.GroupBox;
namespace TelmeVan.AccessUI.PropertiesDialogs
{
	public partial class CardProperties : Form
	{
        private const string SiteCodeConfigValue = "LastUsedNdeSiteCode";
        private const string EngageIssueCodeConfigValue = "LastUsedEngageIssueCode";
        private const string NdeCardFormatConfigValue = "LastUsedNdeCardFormat";
        private const int MaxCommands = 11;
        private readonly DateTime _minDate = new DateTime(2007, 5, 30);          //Min date allowed for controllers
        /// <summary>
        /// The editing constructor sets this as MaxDate on the activation and deactivation pickers,
        /// while _minDate is not applied there.
        /// </summary>
        private readonly DateTime _maxDate = new DateTime(2035, 1, 1);         //Max year = (2034 + 1)
        /// <summary>
        /// Filled from AccessGroup.Enumerate() by the field initializer, which runs before any
        /// constructor body, so each dialog instance holds its own list built when the dialog is
        /// created.
        /// </summary>
        private readonly List<AccessGroup> _allAccessGroups = new List<AccessGroup>(AccessGroup.Enumerate());
        private readonly List<short> _accessGroupPermissionFilterIds = new List<short>();
        
        /// <summary>
        /// Set only by the five-argument constructor, and only after every chained constructor body
        /// has finished.
        /// </summary>
        private bool _readOnly;
        private const short WiQUserLevelManagerMode = 1;
        private const short WiQUserLevelProgrammerMode = 2;
        private TelmeVan.AccessUI.Objects.Card _card;
        private TelmeVan.Utilities.CardEntrySettings _cardEntrySettings;
        private BindingList<CommandData> _commandData = new BindingList<CommandData>();

        private int _issueCodeIndexStore;

		private System.Windows.Forms.GroupBox _groupBoxFlags;
		private System.Windows.Forms.CheckBox _checkBoxActive;
		private System.Windows.Forms.CheckBox _checkBoxOneFreePass;
		private System.Windows.Forms.CheckBox _checkBoxAntipassbackExempt;
		private System.Windows.Forms.CheckBox _checkBoxAdaTiming;
		private System.Windows.Forms.CheckBox _checkBoxPinNumber;
		private System.Windows.Forms.CheckBox _checkBoxUseLimit;
		private System.Windows.Forms.CheckBox _checkBoxNoUpdateUseCount;
		private System.Windows.Forms.TextBox _textBoxCardNumber;
		private System.Windows.Forms.Label _labelCardNumber;
		private System.Windows.Forms.Label _labelIssueCode;
		private System.Windows.Forms.TextBox _textBoxIssueCode;
		private System.Windows.Forms.TextBox _textBoxPinNumber;
		private System.Windows.Forms.Label _labelUseCount;
		private System.Windows.Forms.TextBox _textBoxUseLimit;
		private System.Windows.Forms.TabControl _tabControlCardInformation;
		private System.Windows.Forms.TabPage _tabPageAccessGroups;
		private System.Windows.Forms.TabPage _tabPageCardOptions;
		private System.Windows.Forms.Button _buttonOk;
		private System.Windows.Forms.Button _buttonCancel;
		private System.Windows.Forms.Label _labelAvailable;
		private System.Windows.Forms.TabPage _tabPageUserLevels;

		//For Decentralized and Hybrid  
		private DateTimePicker _dateTimePickerTemporaryUpgradeDays;
		private DateTimePicker _dateTimePickerTemporaryUpgradeDate;
		private DateTimePicker _dateTimePickerVacationEndDate;
		private DateTimePicker _dateTimePickerVacationStartDate;
		private Label _labelVacationEndDate;
		private Label _labelVacationStartDate;
		//-----

		private Label _labelDeactivationDate;
		private Label _labelActivationDate;
		private DateTimePicker _dateTimePickerDeactivationDate;
		private DateTimePicker _dateTimePickerActivationDate;
		private IContainer components;
		private Label _labelPinNumber;
		private GroupBox _groupBoxUserLevels;
		private GroupBox _groupBoxUserLevelInstructions;
		private Label _labelUserLevelInstructions;
		private System.Windows.Forms.CheckBox _checkBoxVacationEndDate;
		private System.Windows.Forms.CheckBox _checkBoxVacationStartDate;
		private System.Windows.Forms.CheckBox _checkBoxDeactivationDate;
		private System.Windows.Forms.CheckBox _checkBoxActivationDate;
		private System.Windows.Forms.Label _labelAccessGroupInstructions;
		private RequiredFieldValidator _validatorCardNumber;
		private ListValidationSummary _listValidationSummary;
		private FormValidator _formValidator;
		private Label _labelImage;
		private Label _labelInstructions;
		private HelpProvider _helpProvider;
		private CustomValidator _customValidatorVacationEndDate;
		private TabPage _tabPageDesignFields;
		private Label _labelExtraField3;
		private TextBox _textBoxExtraField3;
		private Label _labelExtraField2;
		private TextBox _textBoxExtraField2;
		private CheckBox _checkBoxIssueDate;
		private Label _labelIssueDate;
		private DateTimePicker _dateTimePickerIssueDate;
		private Label _labelExtraField1;
		private TextBox _textBoxExtraField1;
		private Label _labelBadgeType;
		private ComboBox _comboBoxBadgeType;
		private Label _labelDesignCardNumber;
		private TextBox _textBoxDesignCardNumber;
		protected System.Windows.Forms.CheckBox _checkBoxAnitpassbackLocation;
		private Label _labelAntipassbackLocation;
		private ComboBox _comboBoxAntipassbackLocation;
		private System.Windows.Forms.CheckBox _checkBoxDesignDeactivationDate;
		private Label _labelDesignDeactivationDate;
		private DateTimePicker _dateTimePickerDesignDeactivationDate;
        private CustomValidator _customValidatorCardNumber;
        private DataGridView _dataGridUserLevels;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn colSlotNumber;
        private DataGridViewComboBoxColumn colUserLevelName;
        private DataGridView datagridAccessGroups;
        private DataGridViewCheckBoxColumn colIsAssigned;
        private DataGridViewTextBoxColumn colAccessGroupName;
        private DataGridViewTextBoxColumn colAccessGroupId;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private ucFilterSearch _ucFilterSearch;
        private TabControl _tabControlHardwareType;
        private TabPage _tabPagePremisys;
        private TabPage _tabPageNde;
        private ComboBox _comboBoxNdeCardFunction;
        private Label _labelNdeCardFunction;
        private Label _labelCardFunctionDescription;
        private Label _labelSiteCode;
        private TabControl _tabControlAccessGroupType;
        private TabPage _tabPageAccessGroupAssignments;
        private TabPage _tabPageLockAccessGroupAssignments;
        private Label _labelLockAccessGroupInstructions;
        private ucFilterSearch _ucFilterSearchLockAccessGroups;
        private DataGridView _dataGridViewLockAccessGroups;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
        private DataGridViewComboBoxColumn dataGridViewComboBoxColumn1;
        private ComboBox _comboBoxNdeSiteCode;
        private DataGridViewCheckBoxColumn dataGridViewCheckBoxColumn1;
        private DataGridViewCheckBoxColumn dataGridViewCheckBoxColumn2;
        private CustomValidator _customValidatorNdeSiteCode;
        private Label _lSelectLocks;
        private ComboBox _comboBoxNdeCardFormat;
        private Label _labelNdeCardFormat;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;
        private Label _labelFunctionWarning;
        private DataGridViewCheckBoxColumn _dataGridViewCheckBoxColumnLockAssignAccessGroup;
        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnLockSiteName;
        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnLockName;
        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnLockId;
        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnNamespaceId;
        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnType;
        private Dictionary<short, short> UserLevelSelection = new Dictionary<short, short>();
        private DataGridView _dataGridViewCredentialCommands;
        private TabPage _tabPageResidentAccess;
        private Button _buttonCredentialBlock;
        private Button _buttonResidentDoorAdd;
        private Button _buttonCredentialReplace;
        private Panel panel1;
        private TelmeVan.BusinessObject.Designer.Label _labelSpaceRemaining;
        private ToolTip _toolTip;
        private Button _buttonDeleteCommand;
        private Label _labelResidentAccessInstructions;
        private DataGridViewTextBoxColumn _columnCommand;
        private DataGridViewTextBoxColumn _columnCredentialData;
        private Label _labelCardData;
        private TextBox _textBoxCardData;
        private CustomValidator _customValidatorCardData;
        private Label _labelEngageIssueCode;
        private ComboBox _comboBoxEngageIssueCode;
        private CustomValidator _customValidatorEngageIssueCode;
        private ImageList _masterImageList;

		[Localizable(false)]
		public CardProperties()
		{
			// InitializeComponent has to run first, because it creates the grids, filter boxes,
			// help provider and PIN box that the following lines use.
			InitializeComponent();
			// A DataGridViewCheckBoxColumn is not sortable by default, so setting Automatic lets a
			// header click sort the groups by whether they are assigned.
			datagridAccessGroups.Columns[colIsAssigned.Index].SortMode = DataGridViewColumnSortMode.Automatic;
		    _ucFilterSearch.ForeColor = Color.DarkGray;
            _ucFilterSearch.BackColor = Color.White;
            _ucFilterSearch.FontStyle = FontStyle.Italic;
            _ucFilterSearch.InitControl();
		    // Only the access group filter gets text-change and leave handlers here; the lock
		    // access group filter below is styled and initialised but not subscribed.
		    _ucFilterSearch.CtrlTextChanged += _ucFilterSearch_CtrlTextChanged;
		    _ucFilterSearch.CtrlLeave += _ucFilterSearch_CtrlLeave;
            //Lock access group filter stuff
		    _ucFilterSearchLockAccessGroups.ForeColor = Color.DarkGray;
		    _ucFilterSearchLockAccessGroups.BackColor = Color.White;
		    _ucFilterSearchLockAccessGroups.FontStyle = FontStyle.Italic;
		    _ucFilterSearchLockAccessGroups.InitControl();

            // The path is the startup folder plus the current UI culture name, so with a UI
            // culture of "fr-FR" the provider looks for StartupPath\fr-FR\IDentiHelp.chm.
            _helpProvider.HelpNamespace = Application.StartupPath + "\\" + Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";

			//  This control requires us to make sure the password character is set and
			//  then remove it if the user has another role.
			if (Thread.CurrentPrincipal.IsInRole(RoleName.ViewUnprotectedPinNumbers))
				_textBoxPinNumber.PasswordChar = (char)0;
		}

        /// <summary>
        /// Chains to the parameterless constructor first, so all controls exist and are styled
        /// before the card and settings are stored and applied.
        /// </summary>
        public CardProperties(TelmeVan.AccessUI.Objects.Card editedCard, ImageList images, string displayName, CardEntrySettings cardEntrySettings) : this() {
            _card = editedCard;
            _masterImageList = images;
            _cardEntrySettings = cardEntrySettings;
            // Once capped, assigning a Value later than _maxDate to either picker makes
            // DateTimePicker throw ArgumentOutOfRangeException, so card dates past that limit
            // cannot be loaded into them.
            _dateTimePickerActivationDate.MaxDate = _maxDate;
            _dateTimePickerDeactivationDate.MaxDate = _maxDate;
            // The Express and Pro ID badge editions drop the access group, card option and user
            // level tabs, and point both card-number validators at the design-field card number
            // box instead of the main one.
            if (AppContext.One.IsPremiSysIDBadgeExpress || AppContext.One.IsPremiSysIDBadgePro) {
                _tabControlCardInformation.TabPages.Remove(this._tabPageAccessGroups);
                _tabControlCardInformation.TabPages.Remove(this._tabPageCardOptions);
                _tabControlCardInformation.TabPages.Remove(this._tabPageUserLevels);
                this._validatorCardNumber.ControlToValidate = this._textBoxDesignCardNumber;
                this._customValidatorCardNumber.ControlToValidate = this._textBoxDesignCardNumber;
            }
            else {
                this._validatorCardNumber.ControlToValidate = this._textBoxCardNumber;
                this._customValidatorCardNumber.ControlToValidate = this._textBoxCardNumber;
                // The design field tab is updated only on the non-badge path; in the badge
                // editions it is left as the designer built it.
                UpdateDesignFieldTab();
            }
            
            // Runs after the validator targets and picker limits are set, so field setup works
            // against the final tab layout and date range.
            SetupFields();
            SetupDialog();
            // Appends to the designer-set text, so the display name follows the existing
            // instruction wording instead of replacing it.
            _labelInstructions.Text += displayName;
        }

        /// <summary>
        /// The extra flag only records read-only mode; all loading is done by the chained
        /// four-argument constructor.
        /// </summary>
        public CardProperties
            (
            TelmeVan.AccessUI.Objects.Card editedCard,
            ImageList images,
            string displayName,
            CardEntrySettings cardEntrySettings,
            bool readOnly
            ) : this(editedCard, images, displayName, cardEntrySettings) {
            // Assigned after SetupFields and SetupDialog have already run, so during construction
            // they still see _readOnly as false.
            _readOnly = readOnly;
        }

        /// <summary>
        /// Sets the user image only when an image list was passed; a null list leaves the label's
        /// designer image in place.
        /// </summary>
        private void SetupDialog() {
            if (_masterImageList != null) {
                // ImageList.Images throws ArgumentOutOfRangeException if the supplied list holds
                // fewer than 34 images.
                this._labelImage.Image = _masterImageList.Images[33];  //DNA_USER_IMG
            }
        }
        /// <summary>
        /// Hides the card data label and box and moves eight controls up by the height that row
        /// took, so the layout shows no empty row.
        /// </summary>
        private void DisplayCardNumberOnly() {
            _labelCardData.Visible = false;
            _textBoxCardData.Visible = false;

            // offset items from here on so it looks like there is no blank space
            int diff = this._dateTimePickerActivationDate.Location.Y - _textBoxCardData.Location.Y;

            // The label, checkbox and picker of each date row move by the same amount, so they
            // stay aligned with one another.
            this._labelActivationDate.Top -= diff;
            this._checkBoxActivationDate.Top -= diff;
            this._dateTimePickerActivationDate.Top -= diff;

            this._labelDeactivationDate.Top -= diff;
            this._checkBoxDeactivationDate.Top -= diff;
            this._dateTimePickerDeactivationDate.Top -= diff;

            // The Active and ADA timing checkboxes sit below the date rows, so they get the same
            // offset to keep their spacing from the pickers.
            this._checkBoxActive.Top -= diff;
            this._checkBoxAdaTiming.Top -= diff;
        }
    }
}
