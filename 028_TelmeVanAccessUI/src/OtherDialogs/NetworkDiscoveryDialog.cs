/*
 * Lets the user pick or type the IP address and port of a device of a given NetworkDeviceType,
 * then for gateways registers new credentials with the gateway management service. A scan finds
 * devices on the LAN through zero-configuration discovery and drops those whose address is already
 * stored in the Premisys database. It lists the rest in a grid, then fills extra columns by type:
 * firmware and serial number fetched over HTTPS for gateways, or controller type, firmware and MAC
 * from the discovery properties for Mercury devices. Selecting a row copies its address into the
 * masked text box, which both validators check. Activate then validates, fills the public result
 * fields, authenticates and closes. The database address list is loaded once and shared by the
 * scan filter and the uniqueness check.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.GatewayManagement;
using TelmeVan.Access.Common.Helper;
using TelmeVan.AccessUI.Properties;
using TelmeVan.CustomValidation;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.OtherDialogs
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    /// <summary>
    /// Callers read ResultIpAddress, ResultPort and ResultSuccessfullyInitiatedAuthentication after
    /// the dialog closes; all three are set in _buttonActivate_Click, and ResultIpAddress is also
    /// set on row selection.
    /// </summary>
    public class NetworkDiscoveryDialog : Form
    {
        private const int MaxIpAddressSegmentLength = 3;
        private const string DotSeparator = ".";
        private const char IpAddressPadCharacter = ' ';
        /// <summary>
        /// Text of the masked box when no digits are entered; Load and MouseClick compare against
        /// it to detect an empty address.
        /// </summary>
        private const string IpDefault = "   .   .   .";
        private const char DotChar = '.';
        private readonly NetworkDeviceType _deviceType;
        private readonly string _previousIpAddress;
        /// <summary>
        /// When true, the entry equal to _previousIpAddress is removed from the in-use list before
        /// the uniqueness check, so the device's own saved address does not count as a clash.
        /// </summary>
        private readonly bool _ipAddressIsSavedInDb;
        /// <summary>
        /// Filled lazily by GetPremisysIpAddresses and kept for the dialog's lifetime; null until
        /// first use.
        /// </summary>
        private List<string> _allPremisysIpAddresses;
        /// <summary>
        /// Set while AddFoundDevicesToGrid adds rows, so _dataGridViewDevices_SelectionChanged
        /// ignores selection events raised during filling.
        /// </summary>
        private bool _currentlyAddingItems;

        private IContainer components;
        private Label _labelIpAddress;
        private TextBox _textBoxIpAddress;
        private Button _buttonActivate;
        private Button _buttonCancel;
        private Button _buttonScan;
        private DataGridView _dataGridViewDevices;
        private CustomValidator _customValidatorIpAddress;
        private MaskedTextBox _maskedTextBoxIpAddress;
        private Label _labelGatewayInstructions;
        private DataGridViewTextBoxColumn _columnIpAddress;
        private DataGridViewTextBoxColumn _columnName;
        private Label _labelPort;
        private TextBox _textBoxPort;
        private CustomValidator _customValidatorPort;

        /// <summary>
        /// The IPAddress that the user has selected upon closing.
        /// </summary>
        public IPAddress ResultIpAddress;

        /// <summary>
        /// Port parsed by NetworkHelper.ParsePort when Activate succeeds validation; as an int
        /// field it stays 0 if the dialog closes any other way.
        /// </summary>
        public int ResultPort;

        /// <summary>
        /// Gets whether or not the user successfully started authentication with the device that clicked OK.
        /// </summary>
        public bool ResultSuccessfullyInitiatedAuthentication;

        /// <summary>
        /// ipAddress and port are optional starting values, and a port of -1 means none and leaves
        /// the port box empty. previousIpAddress is used both to delete the old gateway credential
        /// record and to exempt that address from the uniqueness check.
        /// </summary>
        public NetworkDiscoveryDialog(
            NetworkDeviceType deviceType,
            IPAddress ipAddress = null,
            int port = -1,
            string previousIpAddress = null,
            bool ipAddressIsSavedInDb = false)
        {
            InitializeComponent();

            _deviceType = deviceType;

            if (_deviceType == NetworkDeviceType.Gateway)
            {
                // this title will not be used right away, but it will make it so that if a search is triggered w/o opening the dialog, the title will
                // be correct if/when the search finishes and does populate the dialog.
                Text = Resources.NetworkDiscoveryDialog_NetworkDiscoveryDialog_Gateway_Authentication;
                _labelGatewayInstructions.Visible = true;
            }

            if (_deviceType == NetworkDeviceType.Mercury)
            {
                _buttonActivate.Text = Resources.OKButton;
            }

            // Padding places each octet in its three-character slot; a null address leaves the box
            // blank.
            _maskedTextBoxIpAddress.Text = ipAddress != null ? GetPaddedIpAddressString(ipAddress.ToString()) : string.Empty;

            _textBoxPort.Text = port != -1 ? port.ToString() : string.Empty;

            _previousIpAddress = previousIpAddress;
            _ipAddressIsSavedInDb = ipAddressIsSavedInDb;
        }

        private void NetworkDiscoveryDialog_Load(object sender, EventArgs e)
        {
            // if they are opening a discovery dialog and no ip address is defined, then scan to see what is out there
            if (_maskedTextBoxIpAddress.Text == IpDefault)
            {
                // PerformClick runs the same async handler as a user click, so the button shows
                // the scanning state here too.
                _buttonScan.PerformClick();
            }
        }

        private async void _buttonScan_Click(object sender, EventArgs e)
        {
            _buttonScan.Text = Resources.NetworkDiscoveryDialog__buttonScan_Click_Scanning____;
            // The button stays disabled across the await, so a second scan cannot start while one
            // is running.
            _buttonScan.Enabled = false;

            await ScanNetwork();

            _buttonScan.Text = Resources.Scan;
            _buttonScan.Enabled = true;
        }

        private async Task ScanNetwork()
        {
            // Rows and extra columns from a previous scan are removed first, so type-specific
            // columns are not added twice.
            ClearExistingRowsAndColmnsFromGrid();
            var allDevicesOnLan = await NetworkDiscoveryZeroConf.GetAllDevicesOnLan(_deviceType);
            // Stored entries may carry a port, but only the address part is compared, so a
            // discovered device is hidden if its IP is in use on any port.
            var usedAddresses = GetPremisysIpAddresses().Select(a => a.ParseDeviceEndPoint().IpAddress).ToList();
            var filteredDevices = allDevicesOnLan.Where(d => !usedAddresses.Contains(d.Item1)).ToList();
            AddFoundDevicesToGrid(filteredDevices);
            await AddExtraColumnsToGrid(filteredDevices);
        }

        private void ClearExistingRowsAndColmnsFromGrid()
        {
            _dataGridViewDevices.Rows.Clear();
            // Walks backwards and stops at index 2, so removing a column never shifts one still to
            // visit; columns 0 and 1 are the designer's IP and name columns.
            for (var i = _dataGridViewDevices.Columns.Count - 1; i > 1; i--)
            {
                _dataGridViewDevices.Columns.RemoveAt(i);
            }
        }

        private void AddFoundDevicesToGrid(List<Tuple<IPAddress, string, IReadOnlyDictionary<string, Zeroconf.IService>>> filteredDevices)
        {
            _currentlyAddingItems = true;
            foreach (var row in filteredDevices)
            {
                var ipAddress = row.Item1;
                _dataGridViewDevices.Rows.Add(ipAddress, row.Item2);
            }
            // Leaves no row selected, so nothing is copied into the text box until the user picks
            // a row.
            _dataGridViewDevices.ClearSelection();
            _currentlyAddingItems = false;
        }

        /// <summary>
        /// Extra columns start at index 2. Grid row i matches filteredDevices[i] because
        /// AddFoundDevicesToGrid added rows in list order, and cells are filled by that index.
        /// </summary>
        private async Task AddExtraColumnsToGrid(List<Tuple<IPAddress, string, IReadOnlyDictionary<string, Zeroconf.IService>>> filteredDevices)
        {
            if (_deviceType == NetworkDeviceType.Gateway)
            {
                _dataGridViewDevices.Columns.Add("A", "Firmware");
                _dataGridViewDevices.Columns.Add("B", "Serial Number");
                // Fills cells 2 and 3 of each row from the device's web page before the columns
                // are sized.
                await RetrieveGatewayFirmwareAndSerialNumbers();
                ResizeDataGridColumns();
            }
            else if (_deviceType == NetworkDeviceType.Mercury)
            {
                var colDef = new[]
                {
                    Tuple.Create("ProdVer", "Controller Type"),
                    Tuple.Create("Firmware", "Firmware"),
                    Tuple.Create("MAC", "MAC")
                };
                foreach (var col in colDef)
                {
                    _dataGridViewDevices.Columns.Add(col.Item1, col.Item2);
                }

                var prodVerConversion = ProdVerLookup();
                for (var rowIndex = 0; rowIndex < filteredDevices.Count; rowIndex++)
                {
                    var row = filteredDevices[rowIndex];
                    // Reads the first property set of the service record stored under this service
                    // name.
                    var deviceProperties = row.Item3["_msp2._tcp.local."].Properties[0];
                    for (var colIndex = 0; colIndex < colDef.Length; colIndex++)
                    {
                        var colName = colDef[colIndex].Item1;
                        // Firmware is built from four properties, e.g. SoftMaj 1, SoftMin 2,
                        // SoftBld 3 and IntBld 4 give 1_2_3_4; the other columns copy the property
                        // of the same name.
                        var val = colName == "Firmware" ?
                            $"{deviceProperties["SoftMaj"]}_{deviceProperties["SoftMin"]}_{deviceProperties["SoftBld"]}_{deviceProperties["IntBld"]}" :
                            deviceProperties[colName];
                        // Controller type codes found in the lookup are replaced by the type name;
                        // codes not in it are shown unchanged.
                        if (colName == "ProdVer" && prodVerConversion.TryGetValue(val, out var conversion))
                        {
                            val = conversion;
                        }
                        _dataGridViewDevices.Rows[rowIndex].Cells[2 + colIndex].Value = val;
                    }
                }
                ResizeDataGridColumns();
            }
        }

        private void ResizeDataGridColumns()
        {
            // Every column but the last reverts to the grid's default sizing, the last one takes
            // the remaining width, and AutoResizeColumns then resizes the columns to their
            // content.
            for (var i = 0; i < _dataGridViewDevices.ColumnCount - 1; i++) //skip the last column
            {
                _dataGridViewDevices.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet;
            }
            _dataGridViewDevices.Columns[_dataGridViewDevices.ColumnCount - 1].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            _dataGridViewDevices.AutoResizeColumns();
        }

        /// <summary>
        /// Maps the ProdVer codes reported by discovery to controller type names read from the
        /// SCPTypes table by ID; the table is queried on every call.
        /// </summary>
        private static Dictionary<string, string> ProdVerLookup()
        {
            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var lookup = dc.SCPTypes.ToDictionary(r => r.SCPType_ID, r => r.Name);

                return new Dictionary<string, string>
                {
                    {"7", lookup[4]},
                    {"8", lookup[3]},
                    {"9", lookup[5]},
                    {"21", lookup[129]},
                    {"22", lookup[6]},
                    {"19", lookup[10]}
                };
            }
        }

        /// <summary>
        /// Starts one request per grid row at once over a shared HttpClient and waits for all of
        /// them, so the client and handler are disposed only after every request has finished.
        /// </summary>
        private async Task RetrieveGatewayFirmwareAndSerialNumbers()
        {
            using (var handler = new WebRequestHandler())
            {
                handler.ServerCertificateValidationCallback += (sender, cert, chain, sslPolicyErrors) => true;
                
                using (var client = new HttpClient(handler))
                {
                    var tasks = new List<Task>();

                    for (var i = 0; i < _dataGridViewDevices.RowCount; i++)
                    {
                        // Cell 0 holds the discovered IPAddress, so the request goes to the
                        // device's own address.
                        var url = _dataGridViewDevices.Rows[i].Cells[0].Value.ToString();
                        tasks.Add(ProcessUrlAsync(url, i, client));
                    }

                    await Task.WhenAll(tasks);
                }
            }
        }

        private async Task ProcessUrlAsync(string url, int index, HttpClient client)
        {
            // Only HttpRequestException is caught, which leaves that row's cells blank; other
            // exceptions reach Task.WhenAll in the caller.
            try
            {
                // The await resumes on the UI synchronization context captured from the scan
                // handler, so the grid cells below are set on the UI thread.
                var response = await client.GetStringAsync($"https://{url}/");
                // Captures the text after "Gateway " and "S/N " in two consecutive paragraphs;
                // without a match both groups have empty values, so the cells are set to empty
                // strings.
                var match = Regex.Match(response, @"<p>Gateway (.+?)</p>\s+<p>S/N (.+?)</p>");
                var groups = match.Groups;
                var firmware = groups[1].Value;
                var serialNumber = groups[2].Value;
                _dataGridViewDevices.Rows[index].Cells[2].Value = firmware;
                _dataGridViewDevices.Rows[index].Cells[3].Value = serialNumber;
            }
            catch (HttpRequestException)
            {
            }
        }

        private void _dataGridViewDevices_SelectionChanged(object sender, EventArgs e)
        {
            if (_currentlyAddingItems)
            {
                return;
            }

            // Nothing to do when the grid has no visible rows or the selection was cleared.
            if (!_dataGridViewDevices.Rows.Cast<DataGridViewRow>().Any(s => s.Visible) || _dataGridViewDevices.SelectedCells.Count == 0)
            {
                return;
            }

            // MultiSelect is off, so the row of the first selected cell is the chosen device.
            var ipAddressString = _dataGridViewDevices.SelectedCells[0].OwningRow.Cells[_columnIpAddress.Index].Value.ToString();

            ResultIpAddress = ParseIp(ipAddressString);

            _maskedTextBoxIpAddress.Text = GetPaddedIpAddressString(ResultIpAddress.ToString());

            if (_deviceType == NetworkDeviceType.Gateway)
            {
                // Any port typed earlier is overwritten each time a gateway row is selected.
                _textBoxPort.Text = 443.ToString(); // defaulting the value to the standard SSL port
            }

            // Validation runs at once, so an address already in use is flagged as soon as it is
            // picked.
            _customValidatorIpAddress.Validate();
        }

        private void _buttonActivate_Click(object sender, EventArgs e)
        {
            // Either validator failing returns early and keeps the dialog open for correction.
            _customValidatorIpAddress.Validate();
            if (!_customValidatorIpAddress.IsValid) return;

            _customValidatorPort.Validate();
            if (!_customValidatorPort.IsValid) return;

            ResultIpAddress = ParseIp(_maskedTextBoxIpAddress.Text);
            ResultPort = NetworkHelper.ParsePort(_textBoxPort.Text);

            // The dialog closes whatever the outcome; callers learn whether authentication started
            // from ResultSuccessfullyInitiatedAuthentication.
            ResultSuccessfullyInitiatedAuthentication = AuthenticateDevice(ResultIpAddress, ResultPort);

            Close();
        }

        /// <summary>
        /// Mercury devices need no authentication step and count as success; types not handled here
        /// give false.
        /// </summary>
        private bool AuthenticateDevice(IPAddress ipAddress, int port)
        {
            switch (_deviceType)
            {
                case NetworkDeviceType.Gateway:
                    return AuthenticateGateway(ipAddress, port);
                case NetworkDeviceType.Mercury:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// The old address's credential record is deleted before new credentials are requested, and
        /// the checked-out service is disposed by the using block. An exception from either call
        /// yields false instead of propagating.
        /// </summary>
        private bool AuthenticateGateway(IPAddress ipAddress, int port)
        {
            try
            {
                using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
                {
                    if (!string.IsNullOrEmpty(_previousIpAddress))
                    {
                        service.Value.DeleteGatewayCredentialRecord(_previousIpAddress);
                    }

                    service.Value.ExecuteNewGatewayCredentialsCommand($"{ipAddress}:{port}");
                }

                return true;
            }
            catch (Exception)
            {
                // we need to ask credentials, so quit without cancellation of the dialog.
                return false;
            }
        }

        /// <summary>
        ///     Auto selects parts of the IP address when the user presses the '.' key
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">keypress handling arguments</param>
        private void _maskedTextBoxIpAddress_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
                // Typing a dot moves the caret to the next dot at or after it. For example, text
                // "192.   .   ." with the caret at 1 gives sub "92.   .   .", firstDot 2 and a new
                // caret position of 3.
                if (e.KeyChar == DotChar)
                {
                    var maskedTextBox = (MaskedTextBox)sender;
                    var selectStart = maskedTextBox.SelectionStart;
                    // With the caret at the end, there is nothing after it to search.
                    if (selectStart > maskedTextBox.Text.Length - 1)
                    {
                        return;
                    }
                    var sub = maskedTextBox.Text.Substring(selectStart);
                    var firstDot = sub.IndexOf(DotChar);
                    if (firstDot != -1)
                    {
                        var dotIndex = firstDot + selectStart;
                        maskedTextBox.SelectionStart = dotIndex;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors go to the application's exception handler instead of escaping the event.
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        ///     Select the first part of the IP address if it is the default value
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">mouse click arguments</param>
        private void _maskedTextBoxIpAddress_MouseClick(object sender, MouseEventArgs e)
        {
            try
            {
                var maskedTextBox = (MaskedTextBox)sender;
                // we can't be sure the format is preserved so just select the first part of the IP - the initial value is just IP spaces and dots
                if (maskedTextBox.Text == IpDefault)
                {
                    // Selects the first three-character octet, so typing replaces it.
                    maskedTextBox.Select(0, MaxIpAddressSegmentLength);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        ///     Pads an IP address, converts it to [x][ ][ ].[ ][x][ ].[ ][ ][x]
        /// </summary>
        /// <param name="ipAddressString">IP address to pad</param>
        /// <returns></returns>
        internal static string GetPaddedIpAddressString(string ipAddressString)
        {
            // Null or empty input yields an empty string.
            if (string.IsNullOrEmpty(ipAddressString))
            {
                return string.Empty;
            }

            var ipAddressStringBuilder = string.Empty;
            var ipSegments = ipAddressString.Split(new[] { DotSeparator }, StringSplitOptions.None);
            foreach (var segment in ipSegments)
            {
                switch (segment.Length)
                {
                    case 3:
                        ipAddressStringBuilder += segment;
                        continue;
                    case 2:
                        ipAddressStringBuilder += segment.PadLeft(MaxIpAddressSegmentLength, IpAddressPadCharacter);
                        break;
                    default:
                        ipAddressStringBuilder += segment.PadLeft(MaxIpAddressSegmentLength, IpAddressPadCharacter);
                        break;
                }
            }

            return ipAddressStringBuilder;
        }

        /// <summary>
        ///     Parses [xxx] [ ].[ ] [ ].[xxx]... into an IPAddress object using dots as separators
        /// </summary>
        /// <param name="ipText">IP text to parse</param>
        /// <returns></returns>
        public static IPAddress ParseIp(string ipText)
        {
            var strArray = ipText.Split('.');
            var fixedIpAddress = string.Empty;
            foreach (var subStr in strArray)
            {
                byte num;
                var format = byte.TryParse(subStr.Trim(), out num);
                if (!format)
                {
                    return null;
                }

                if (fixedIpAddress == string.Empty)
                {
                    fixedIpAddress = fixedIpAddress + num.ToString();
                }
                else
                {
                    fixedIpAddress = fixedIpAddress + "." + num.ToString();
                }
            }

            // The rebuilt string gets a final check by IPAddress.TryParse, and a failure there
            // also yields null.
            if (!IPAddress.TryParse(fixedIpAddress, out var ipAddress))
            {
                return null;
            }

            return ipAddress;
        }

        /// <summary>
        ///     Validates the Ip address
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">validating handling arguments</param>
        private void _customValidatorIpAddress_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // The port is parsed here as well, because uniqueness is judged on the address and
                // the port together.
                var ipAddress = ParseIp(_maskedTextBoxIpAddress.Text);
                var port = NetworkHelper.ParsePort(_textBoxPort.Text);

                // NetworkHelper.ParsePort signals an unusable port with -1.
                if (ipAddress == null || port == -1)
                {
                    // no need to check for uniqueness.    
                    e.Valid = false;
                    _customValidatorIpAddress.ErrorMessage = Resources.Please_enter_a_valid_IP_address_and_port;
                }
                else if (!IsUniqueIpAddress(ipAddress.ToString(), port))
                {
                    e.Valid = false;
                    _customValidatorIpAddress.ErrorMessage = Resources.This_IP_address_and_port_is_already_in_use;
                }
                else
                {
                    e.Valid = true;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                // A check that throws counts as invalid, so Activate returns without closing.
                e.Valid = false;
            }
        }

        private bool IsUniqueIpAddress(string ipAddress, int port)
        {
            var ipAddressAndPort = $"{ipAddress}:{port}";
            // Works on a copy, so removing the previous address leaves the cached list unchanged.
            var otherIpAddresses = new List<string>(GetPremisysIpAddresses());
            if (_ipAddressIsSavedInDb)
            {
                // if the ip address for the current device is already saved, need to filter it out.
                // we can try to filter by either just the ip address or ip address and port
                otherIpAddresses.Remove(_previousIpAddress);
            }

            return (ipAddress == _previousIpAddress || ipAddressAndPort == _previousIpAddress || !otherIpAddresses.Any(
                s => string.Equals(s, ipAddress, StringComparison.CurrentCultureIgnoreCase) || string.Equals(s, ipAddressAndPort, StringComparison.CurrentCultureIgnoreCase)));
        }

        private List<string> GetPremisysIpAddresses()
        {
            // The list is cached after the first call, so database changes made while the dialog
            // is open are not seen.
            if (_allPremisysIpAddresses != null)
            {
                return _allPremisysIpAddresses;
            }

            _allPremisysIpAddresses = new List<string>();
            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Collects addresses from gateways, SCP communication strings and SIO IP
                // assignments, skipping null gateway addresses.
                _allPremisysIpAddresses
                    .AddRange(dc.NdeGateways.Select(s => s.IpAddress).Where(s => s != null));

                // SCP communication strings are trimmed and then passed through
                // ReplacePortDotWithColon before being added.
                var ipAddressesFromSCPTable = dc.SCPs.Select(s => s.CommString.Trim()).Where(s => s != null);

                // the above query does not handle the format with port number in IP Address field
                _allPremisysIpAddresses.AddRange(ipAddressesFromSCPTable.Select(s => s.ReplacePortDotWithColon()));

                // SIO addresses are stored as numbers and turned into dotted text through the
                // IPAddress(long) constructor.
                _allPremisysIpAddresses.AddRange(dc.SIOIpAssignments.Select(s => s.IpAddress).Where(s => s != null).Select(s => new IPAddress((long)s).ToString()));
            }

            return _allPremisysIpAddresses;
        }

        private void _customValidatorPort_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            var port = NetworkHelper.ParsePort(_textBoxPort.Text);
            // The port is valid unless ParsePort returns -1.
            e.Valid = !(port == -1);
        }

        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on an explicit dispose.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the controls, applies the localized resources and attaches the handlers for
        /// Activate, Scan, grid SelectionChanged, the mask's KeyPress and MouseClick, both
        /// validators and Load. AcceptButton makes Enter run Activate, and the Cancel button closes
        /// with DialogResult.Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new ComponentResourceManager(typeof(NetworkDiscoveryDialog));
            _labelIpAddress = new Label();
            _textBoxIpAddress = new TextBox();
            _buttonActivate = new Button();
            _buttonCancel = new Button();
            _buttonScan = new Button();
            _dataGridViewDevices = new DataGridView();
            _columnIpAddress = new DataGridViewTextBoxColumn();
            _columnName = new DataGridViewTextBoxColumn();
            _maskedTextBoxIpAddress = new MaskedTextBox();
            _labelGatewayInstructions = new Label();
            _customValidatorIpAddress = new CustomValidator();
            _labelPort = new Label();
            _textBoxPort = new TextBox();
            _customValidatorPort = new CustomValidator();
            ((ISupportInitialize)_dataGridViewDevices).BeginInit();
            ((ISupportInitialize)_customValidatorIpAddress).BeginInit();
            ((ISupportInitialize)_customValidatorPort).BeginInit();
            SuspendLayout();
            // 
            // _labelIpAddress
            // 
            resources.ApplyResources(_labelIpAddress, "_labelIpAddress");
            _labelIpAddress.Name = "_labelIpAddress";
            // 
            // _textBoxIpAddress
            // 
            resources.ApplyResources(_textBoxIpAddress, "_textBoxIpAddress");
            _textBoxIpAddress.Name = "_textBoxIpAddress";
            // 
            // _buttonActivate
            // 
            resources.ApplyResources(_buttonActivate, "_buttonActivate");
            _buttonActivate.Name = "_buttonActivate";
            _buttonActivate.UseVisualStyleBackColor = true;
            _buttonActivate.Click += new EventHandler(_buttonActivate_Click);
            // 
            // _buttonCancel
            // 
            resources.ApplyResources(_buttonCancel, "_buttonCancel");
            _buttonCancel.DialogResult = DialogResult.Cancel;
            _buttonCancel.Name = "_buttonCancel";
            _buttonCancel.UseVisualStyleBackColor = true;
            // 
            // _buttonScan
            // 
            resources.ApplyResources(_buttonScan, "_buttonScan");
            _buttonScan.Name = "_buttonScan";
            _buttonScan.UseVisualStyleBackColor = true;
            _buttonScan.Click += new EventHandler(_buttonScan_Click);
            // 
            // _dataGridViewDevices
            // 
            _dataGridViewDevices.AllowUserToAddRows = false;
            _dataGridViewDevices.AllowUserToDeleteRows = false;
            _dataGridViewDevices.AllowUserToResizeRows = false;
            _dataGridViewDevices.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            _dataGridViewDevices.Columns.AddRange(new DataGridViewColumn[] { _columnIpAddress, _columnName });
            resources.ApplyResources(_dataGridViewDevices, "_dataGridViewDevices");
            _dataGridViewDevices.MultiSelect = false;
            _dataGridViewDevices.Name = "_dataGridViewDevices";
            _dataGridViewDevices.ReadOnly = true;
            _dataGridViewDevices.RowHeadersVisible = false;
            _dataGridViewDevices.SelectionChanged += new EventHandler(_dataGridViewDevices_SelectionChanged);
            // 
            // _columnIpAddress
            // 
            _columnIpAddress.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            resources.ApplyResources(_columnIpAddress, "_columnIpAddress");
            _columnIpAddress.Name = "_columnIpAddress";
            _columnIpAddress.ReadOnly = true;
            // 
            // _columnName
            // 
            _columnName.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(_columnName, "_columnName");
            _columnName.Name = "_columnName";
            _columnName.ReadOnly = true;
            // 
            // _maskedTextBoxIpAddress
            // 
            resources.ApplyResources(_maskedTextBoxIpAddress, "_maskedTextBoxIpAddress");
            _maskedTextBoxIpAddress.Name = "_maskedTextBoxIpAddress";
            _maskedTextBoxIpAddress.MouseClick += new MouseEventHandler(_maskedTextBoxIpAddress_MouseClick);
            _maskedTextBoxIpAddress.KeyPress += new KeyPressEventHandler(_maskedTextBoxIpAddress_KeyPress);
            // 
            // _labelGatewayInstructions
            // 
            resources.ApplyResources(_labelGatewayInstructions, "_labelGatewayInstructions");
            _labelGatewayInstructions.Name = "_labelGatewayInstructions";
            // 
            // _customValidatorIpAddress
            // 
            _customValidatorIpAddress.ControlToValidate = _maskedTextBoxIpAddress;
            resources.ApplyResources(_customValidatorIpAddress, "_customValidatorIpAddress");
            _customValidatorIpAddress.Validating += new CustomValidator.ValidatingEventHandler(_customValidatorIpAddress_Validating);
            // 
            // _labelPort
            // 
            resources.ApplyResources(_labelPort, "_labelPort");
            _labelPort.Name = "_labelPort";
            // 
            // _textBoxPort
            // 
            resources.ApplyResources(_textBoxPort, "_textBoxPort");
            _textBoxPort.Name = "_textBoxPort";
            // 
            // _customValidatorPort
            // 
            _customValidatorPort.ControlToValidate = _textBoxPort;
            resources.ApplyResources(_customValidatorPort, "_customValidatorPort");
            _customValidatorPort.Validating += new CustomValidator.ValidatingEventHandler(_customValidatorPort_Validating);
            // 
            // NetworkDiscoveryDialog
            // 
            AcceptButton = _buttonActivate;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = _buttonCancel;
            Controls.Add(_textBoxPort);
            Controls.Add(_labelPort);
            Controls.Add(_labelGatewayInstructions);
            Controls.Add(_maskedTextBoxIpAddress);
            Controls.Add(_dataGridViewDevices);
            Controls.Add(_buttonScan);
            Controls.Add(_buttonCancel);
            Controls.Add(_buttonActivate);
            Controls.Add(_textBoxIpAddress);
            Controls.Add(_labelIpAddress);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Name = "NetworkDiscoveryDialog";
            ShowIcon = false;
            Load += new EventHandler(NetworkDiscoveryDialog_Load);
            ((ISupportInitialize)_dataGridViewDevices).EndInit();
            ((ISupportInitialize)_customValidatorIpAddress).EndInit();
            ((ISupportInitialize)_customValidatorPort).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
