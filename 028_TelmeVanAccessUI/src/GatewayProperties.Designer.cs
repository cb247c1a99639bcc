using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The main piece of the gateway dialog: its texts, state, controls and constructors. The
    /// other pieces hold its behaviour; one timer polls the gateway for what they ask.
    /// </summary>
    public partial class GatewayProperties
    {
        private const string UnknownDeviceInfoString = "N/A";
        private const string UnknownDeviceTypeString = "Unknown";
        private const string NdeDeviceTypeString = "NDE";
        private const string SchlageControlDeviceTypeString = "Control";
        private const string LeDeviceTypeString = "LE";
        private const string RmruDeviceTypeString = "RM/RU";
        private const string CteDeviceTypeString = "CTE";
        private const string LinkedOnlineDoorString = "Linked";
        private const string UnlinkedOnlineDoorString = "Unlinked";
        private const string OfflineDoorString = "Offline";
        private const string NewDeviceString = "New";
        private const string AuthenticateString = "Authenticate";
        private const string AuthenticatingString = "Authenticating...";

        private readonly Gateway _gateway;
        private readonly bool _scanOnly;
        private readonly int _maxGatewayLinks = Gateway.GetGatewayLinkLimit();

        private List<EngageDeviceInfo> _allDevices = new List<EngageDeviceInfo>();
        private string _gatewayDeviceId = string.Empty;
        private string _gatewayJson;
        private DateTime _gatewayJsonTime;
        private bool _gatewayOnline;
        private bool _authenticatedInThisEditFlag;
        private bool _getAvailableDevices;
        private bool _getGatewayAuthInfo;
        private bool _getGatewayDetailsJson;
        private int _getAvailableDevicesRetryCount;
        private int _getGatewayAuthRetryCount;
        private int _getGatewayDetailsJsonRetryCount;
        private int _acrCount = -1;
        private int _linkedNdeLockCount = -1;
        private int _linkedRmruLockCount = -1;
        private int _ndeLicenseCount = -1;
        private int _rmruLicenseCount = -1;

        private TabPage _tabPageLockAssignment;
        private Label _labelIpAddressOfGateway;
        private Label _labelSerialNumberOfGateway;
        private Label _labelDeviceNameOfGateway;
        private Label _labelSoftwareVersionOfGateway;
        private Label _labelHardwareVersionOfGateway;
        private Label _labelManufactureDateOfGateway;
        private Label _labelDiscoveryMethod;
        private Label _labelAuthenticationStatus;
        private Label _labelLinkCount;
        private MaskedTextBox _maskedTextBoxIpAddress;
        private TextBox _textBoxPort;
        private ComboBox _comboBoxIpMode;
        private ComboBox _comboBoxGmtRegion;
        private ComboBox _comboBoxRetryCount;
        private Button _buttonAuthenticate;
        private Button _buttonScan;
        private ucFilterSearch _ucFilterSearch;
        private DataGridView _dataGridViewDevices;
        private DataGridViewCheckBoxColumn _columnCheckBoxLink;
        private DataGridViewTextBoxColumn _columnTextBoxDeviceName;
        private DataGridViewTextBoxColumn _columnTextBoxSerialNumber;
        private DataGridViewTextBoxColumn _columnTextBoxDeviceType;
        private DataGridViewTextBoxColumn _columnTextBoxDeviceState;
        private Timer _timerGatewayUpdate;

        public GatewayProperties(Gateway gateway, bool isEditMode) : this(gateway, isEditMode, false)
        {
        }

        /// <summary>
        /// With scanOnly, the dialog serves only to scan for and link the gateway's locks.
        /// </summary>
        public GatewayProperties(Gateway gateway, bool isEditMode, bool scanOnly) : base(gateway)
        {
            _gateway = gateway;
            _scanOnly = scanOnly;
            InitializeComponent();
            IsEditMode = isEditMode;
        }

        private void InitializeComponent()
        {
            _tabPageLockAssignment = new TabPage { Name = "_tabPageLockAssignment" };
            _labelIpAddressOfGateway = new Label { AutoSize = true };
            _labelSerialNumberOfGateway = new Label { AutoSize = true };
            _labelDeviceNameOfGateway = new Label { AutoSize = true };
            _labelSoftwareVersionOfGateway = new Label { AutoSize = true };
            _labelHardwareVersionOfGateway = new Label { AutoSize = true };
            _labelManufactureDateOfGateway = new Label { AutoSize = true };
            _labelDiscoveryMethod = new Label { AutoSize = true };
            _labelAuthenticationStatus = new Label { AutoSize = true };
            _labelLinkCount = new Label { AutoSize = true };
            _maskedTextBoxIpAddress = new MaskedTextBox { Mask = "000.000.000.000" };
            _textBoxPort = new TextBox();
            _comboBoxIpMode = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
            _comboBoxGmtRegion = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
            _comboBoxRetryCount = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
            _buttonAuthenticate = new Button { Text = AuthenticateString };
            _buttonScan = new Button();
            _ucFilterSearch = new ucFilterSearch();
            _dataGridViewDevices = new DataGridView { AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersVisible = false, Dock = DockStyle.Fill };
            _columnCheckBoxLink = new DataGridViewCheckBoxColumn { Name = "_columnCheckBoxLink" };
            _columnTextBoxDeviceName = new DataGridViewTextBoxColumn { Name = "_columnTextBoxDeviceName", ReadOnly = true };
            _columnTextBoxSerialNumber = new DataGridViewTextBoxColumn { Name = "_columnTextBoxSerialNumber", ReadOnly = true };
            _columnTextBoxDeviceType = new DataGridViewTextBoxColumn { Name = "_columnTextBoxDeviceType", ReadOnly = true };
            _columnTextBoxDeviceState = new DataGridViewTextBoxColumn { Name = "_columnTextBoxDeviceState", ReadOnly = true };
            _dataGridViewDevices.Columns.AddRange(new DataGridViewColumn[] { _columnCheckBoxLink, _columnTextBoxDeviceName, _columnTextBoxSerialNumber, _columnTextBoxDeviceType, _columnTextBoxDeviceState });
            _timerGatewayUpdate = new Timer { Interval = 1000 };
            _timerGatewayUpdate.Tick += _timerGatewayUpdate_Tick;

            var mainPanel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, AutoScroll = true };
            mainPanel.Controls.AddRange(new Control[]
            {
                _labelIpAddressOfGateway, _labelSerialNumberOfGateway, _labelDeviceNameOfGateway, _labelSoftwareVersionOfGateway,
                _labelHardwareVersionOfGateway, _labelManufactureDateOfGateway, _labelDiscoveryMethod, _comboBoxIpMode,
                _maskedTextBoxIpAddress, _textBoxPort, _comboBoxGmtRegion, _comboBoxRetryCount, _buttonAuthenticate, _labelAuthenticationStatus,
            });
            var lockPanel = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
            lockPanel.Controls.AddRange(new Control[] { _ucFilterSearch, _buttonScan, _labelLinkCount });
            _tabPageLockAssignment.Controls.Add(_dataGridViewDevices);
            _tabPageLockAssignment.Controls.Add(lockPanel);

            if (_TabPageMain != null)
                _TabPageMain.Controls.Add(mainPanel);
            if (_TabControlProperties != null)
                _TabControlProperties.TabPages.Add(_tabPageLockAssignment);
            _timerGatewayUpdate.Start();
        }
    }
}
