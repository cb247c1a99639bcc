/*
 * Lets the user pick one device to add, either from a grid filled by the Cornwall service client
 * or by typing a device ID and choosing a type by hand. Loading and refreshing fetch the device
 * list, keep only types listed in TypeNameMap whose serial numbers are not already in the node
 * dictionary, and wrap each one for grid binding. Checkbox clicks are committed at once, so
 * OnCellValueChanged sees each change, keeps at most one row checked and updates the Add button.
 * Search text, sorting and refresh all reapply the same row filter. Callers read ManualAdd and
 * SelectedDevice once the dialog closes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Utilities;
using TelmeVan.WcfClient;
using TelmeVan.WcfClient.CornwallService;
using Constant = TelmeVan.Access.Common.Constant;

namespace TelmeVan.AccessUI.OtherDialogs
{
    public partial class OfflineDiscoveryDialog : Form
    {
        public bool ManualAdd => _checkBoxManualAdd.Checked;

        public Device SelectedDevice
        {
            get
            {
                // Several keys share one display name, so the reverse lookup returns whichever
                // matching key the enumeration reaches first; if no entry matches, Key is the
                // enum's default value.
                var deviceType = TypeNameMap.FirstOrDefault(entry => entry.Value == _comboBoxType.Text).Key;
                if (_checkBoxManualAdd.Checked)
                {
                    // In manual mode the result is a new Device built only from the typed ID and
                    // the chosen type.
                    return new Device
                    {
                        SerialNumberShort = _textBoxDeviceId.Text,
                        DeviceType = deviceType
                    };
                }

                // Otherwise this returns the device of the first checked row, or null when no row
                // is checked.
                return _dataGridViewAvailableLocks.Rows.Cast<DataGridViewRow>()
                    .Where(row => Convert.ToBoolean(row.Cells[_columnSelected.Index].Value))
                    .Select(row => (row.DataBoundItem as DeviceUIWrapper)?.Device)
                    .FirstOrDefault();
            }
        }

        /// <summary>
        /// Gives each device type its display name. It also decides which fetched devices are shown
        /// at all, since LoadDevices drops any type missing from it.
        /// </summary>
        public static readonly Dictionary<EngageDeviceType, string> TypeNameMap = new Dictionary<EngageDeviceType, string>
        {
            {EngageDeviceType.LE, ResUI.LE},
            {EngageDeviceType.LE_Mortise, ResUI.LE},
            {EngageDeviceType.LE_Mortise_Dual, ResUI.LE},
            {EngageDeviceType.LE_Programmer, ResUI.LE},
            {EngageDeviceType.LE_Programmer_Mortise, ResUI.LE},
            {EngageDeviceType.LE_Programmer_Mortise_Dual, ResUI.LE},
            {EngageDeviceType.RU, ResUI.RU},
            {EngageDeviceType.RM, ResUI.RM},
            {EngageDeviceType.RMRU, ResUI.RMRU},
            {EngageDeviceType.NDE, ResUI.NDE},
            {EngageDeviceType.NDE_Pim, ResUI.NDE},
            {EngageDeviceType.CTE, ResUI.CTE},
            {EngageDeviceType.Unknown, ResUI.Unknown}
        };

        private readonly SortableBindingList<DeviceUIWrapper> _devices = new SortableBindingList<DeviceUIWrapper>();
        /// <summary>
        /// The four names offered in the manual type list; each one resolves back to a type through
        /// TypeNameMap in SelectedDevice.
        /// </summary>
        private readonly List<string> _typeDataSource = new List<string>
        {
            ResUI.NDE,
            ResUI.LE,
            ResUI.RMRU,
            ResUI.CTE
        };

        public OfflineDiscoveryDialog()
        {
            // Must run first, because it creates the controls that the steps below configure.
            InitializeComponent();
            InitializeDataGrid();
            InitializeSearch();
            _comboBoxType.DataSource = _typeDataSource;
            _comboBoxType.SelectedIndex = 0;
        }

        ~OfflineDiscoveryDialog()
        {
            _dataGridViewAvailableLocks.CellValueChanged -= OnCellValueChanged;
        }

        private void InitializeDataGrid()
        {
            // Turning auto-generation off keeps the grid to the four designer columns, and each
            // one is bound to a wrapper property by name.
            _dataGridViewAvailableLocks.AutoGenerateColumns = false;
            _dataGridViewAvailableLocks.DataSource = _devices;
            _dataGridViewAvailableLocks.Columns[_columnSelected.Index].DataPropertyName = nameof(DeviceUIWrapper.Selected);
            _dataGridViewAvailableLocks.Columns[_columnName.Index].DataPropertyName = nameof(DeviceUIWrapper.FriendlyName);
            _dataGridViewAvailableLocks.Columns[_columnType.Index].DataPropertyName = nameof(DeviceUIWrapper.DisplayType);
            _dataGridViewAvailableLocks.Columns[_columnDeviceId.Index].DataPropertyName = nameof(DeviceUIWrapper.SerialNumberShort);
        }

        private void InitializeSearch()
        {
            _ucFilterSearch.ForeColor = Color.DarkGray;
            _ucFilterSearch.BackColor = Color.White;
            _ucFilterSearch.FontStyle = FontStyle.Italic;
            // The colour and italic style are set before InitControl, which runs after them.
            _ucFilterSearch.InitControl();
            _ucFilterSearch.CtrlTextChanged += OnCtrlTextChanged;
            _ucFilterSearch.CtrlLeave += OnCtrlLeave;
        }

        private async void OnLoad(object sender, EventArgs e)
        {
            // The grid is filled from the service after the form is shown.
            await LoadDevices();
        }

        private async void OnRefreshClick(object sender, EventArgs e)
        {
            _progressBar.Style = ProgressBarStyle.Marquee;
            // Unsubscribed here because the finally block in LoadDevices subscribes it again, so
            // the handler is attached once after each load.
            _dataGridViewAvailableLocks.CellValueChanged -= OnCellValueChanged;

            _devices.Clear();
            await LoadDevices();
            // Reapplies the current search text so the newly loaded rows obey it.
            FilterDataGridView(vm => 
                CaseInsensitiveContains(vm.FriendlyName, _ucFilterSearch.ControlText) ||
                CaseInsensitiveContains(vm.DisplayType, _ucFilterSearch.ControlText) ||
                CaseInsensitiveContains(vm.SerialNumberShort, _ucFilterSearch.ControlText));
        }

        private async Task LoadDevices()
        {
            try
            {
                using (var client = ServiceClientHelper.GetCornwallServiceClient())
                {
                    // Serial numbers already in the node dictionary are left out of the list
                    // below.
                    var existingSerialNumbers = client.GetEngageNodeDictionary().Keys;
                    var devices = await client.GetEngageDeviceListAsync();
                    // On a null or empty list only a warning is shown; the finally block still
                    // stops the marquee and attaches the cell handler.
                    if (devices == null || !devices.Any())
                    {
                        MessageBox.Show(ResUI.EngageSiteMissingWarningMessage, ResUI.Warning, MessageBoxButtons.OK);
                        return;
                    }

                    _devices.AddRange(devices
                        .Where(device => 
                            TypeNameMap.Keys.Contains(device.DeviceType) && 
                            !existingSerialNumbers.Contains(device.SerialNumberShort))
                        .Select(device => new DeviceUIWrapper(device)));
                }
            }
            catch (Exception ex)
            {
                // Any failure during loading is passed to the exception handler and then reported
                // in a message box; the dialog stays open.
                AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(Constant.ExceptionFailUIProcessing, Constant.HeaderProcessingError,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Runs on every path, so the progress bar always leaves marquee mode and checkbox
                // changes are tracked only after loading ends.
                _progressBar.Style = ProgressBarStyle.Continuous;
                _dataGridViewAvailableLocks.CellValueChanged += OnCellValueChanged;
            }
        }


        private void OnManualCheckStateChanged(object sender, EventArgs e)
        {
            _textBoxDeviceId.Enabled = _checkBoxManualAdd.Checked;
            _comboBoxType.Enabled = _checkBoxManualAdd.Checked;
            _dataGridViewAvailableLocks.Enabled = !_checkBoxManualAdd.Checked;

            // The grid is disabled in manual mode, and these colours grey it out to show that.
            _dataGridViewAvailableLocks.DefaultCellStyle.BackColor = _checkBoxManualAdd.Checked ? SystemColors.Control : SystemColors.Window;
            _dataGridViewAvailableLocks.DefaultCellStyle.ForeColor = _checkBoxManualAdd.Checked ? SystemColors.GrayText : SystemColors.ControlText;
            _dataGridViewAvailableLocks.DefaultCellStyle.SelectionBackColor = _checkBoxManualAdd.Checked ? SystemColors.Control : SystemColors.Highlight;
            _dataGridViewAvailableLocks.DefaultCellStyle.SelectionForeColor = _checkBoxManualAdd.Checked ? SystemColors.GrayText : SystemColors.HighlightText;

            // For example, ticking Add Manually enables Add even with no row checked; unticking it
            // leaves Add disabled, because the rows were cleared below.
            _buttonAdd.Enabled = _dataGridViewAvailableLocks.Rows.Cast<DataGridViewRow>()
                                     .Any(row => Convert.ToBoolean(row.Cells[_columnSelected.Index].Value)) ||
                                 _checkBoxManualAdd.Checked;
            if (_checkBoxManualAdd.Checked)
            {
                // Clears every row's check so a grid pick cannot linger behind a manual entry.
                // Each change fires OnCellValueChanged, which only recomputes Add.
                _dataGridViewAvailableLocks.Rows.Cast<DataGridViewRow>().Select(row => row.Cells[_columnSelected.Index]).ToList().ForEach(s => s.Value = false);
            }

        }

        private void OnCellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Check if the changed cell is the checkbox cell
            if (e.ColumnIndex != _columnSelected.Index)
            {
                return;
            }

            // Only a newly checked box needs action; an uncheck just falls through to the Add
            // button update.
            var checkBoxCell = _dataGridViewAvailableLocks.Rows[e.RowIndex].Cells[e.ColumnIndex] as DataGridViewCheckBoxCell;
            if (checkBoxCell != null && Convert.ToBoolean(checkBoxCell.Value))
            {
                // Get all other rows that are checked
                var checkedRows = _dataGridViewAvailableLocks.Rows.Cast<DataGridViewRow>()
                    .Where(row => 
                        Convert.ToBoolean(row.Cells[_columnSelected.Index].Value) && 
                        row.Index != checkBoxCell.RowIndex); // Exclude the current row

                // Uncheck all other rows
                foreach (var row in checkedRows)
                {
                    // This keeps the selection to one row: checking row 2 while row 0 is checked
                    // sets row 0 to false. That change re-enters this handler with a false value,
                    // so it only recomputes Add.
                    row.Cells[_columnSelected.Index].Value = false;
                }
            }

            _buttonAdd.Enabled = _dataGridViewAvailableLocks.Rows.Cast<DataGridViewRow>()
                                     .Any(row => Convert.ToBoolean(row.Cells[_columnSelected.Index].Value)) ||
                                 _checkBoxManualAdd.Checked;
        }

        private void OnCurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            if (_dataGridViewAvailableLocks.IsCurrentCellDirty &&
                _dataGridViewAvailableLocks.CurrentCell is DataGridViewCheckBoxCell)
            {
                // A checkbox edit is otherwise committed only when the cell loses focus; ending
                // the edit here raises CellValueChanged right after the click.
                _dataGridViewAvailableLocks.EndEdit();
            }
        }

        private void OnCtrlTextChanged(object sender, EventArgs e)
        {
            FilterDataGridView(vm => 
                CaseInsensitiveContains(vm.FriendlyName, _ucFilterSearch.ControlText) ||
                CaseInsensitiveContains(vm.DisplayType, _ucFilterSearch.ControlText) ||
                CaseInsensitiveContains(vm.SerialNumberShort, _ucFilterSearch.ControlText));
        }

        private void OnCtrlLeave(object sender, EventArgs e)
        {
            // Leaving the search box shows every row again, whatever text it still holds.
            FilterDataGridView(_ => true);
        }

        private static bool CaseInsensitiveContains(string source, string toCheck)
        {
            // Uses a culture-aware case-insensitive search; an empty toCheck gives index 0, so an
            // empty search matches every row.
            return source.IndexOf(toCheck, StringComparison.CurrentCultureIgnoreCase) >= 0;
        }

        private void FilterDataGridView(Predicate<DeviceUIWrapper> filter)
        {
            try
            {
                var cm = (CurrencyManager) BindingContext[_dataGridViewAvailableLocks.DataSource];
                // Binding is suspended around the loop because a bound grid refuses to hide the
                // row that holds the current position.
                cm.SuspendBinding();
                foreach (DataGridViewRow row in _dataGridViewAvailableLocks.Rows)
                {
                    row.Visible = filter((DeviceUIWrapper) row.DataBoundItem);
                }

                cm.ResumeBinding();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                // A filtering failure is logged, reported and ends the dialog with Cancel.
                HandlePropertiesDialogError();
            }
        }

        protected void HandlePropertiesDialogError()
        {
            MessageBox.Show(Constant.ExceptionFailUIProcessing, Constant.HeaderProcessingError,
                MessageBoxButtons.OK, MessageBoxIcon.Error);
            // Setting Cancel before Close means callers see the dialog as cancelled.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void OnSorted(object sender, EventArgs e)
        {
            // The current search filter is applied again to the re-sorted rows.
            FilterDataGridView(vm => 
                CaseInsensitiveContains(vm.FriendlyName, _ucFilterSearch.ControlText) ||
                CaseInsensitiveContains(vm.DisplayType, _ucFilterSearch.ControlText) ||
                CaseInsensitiveContains(vm.SerialNumberShort, _ucFilterSearch.ControlText));
        }

        /// <summary>
        /// Binds one service device to the grid: Selected backs the checkbox column, and the other
        /// properties feed the text columns.
        /// </summary>
        private class DeviceUIWrapper
        {
            public bool Selected { get; set; }
            public Device Device { get; }
            public string FriendlyName => Device.FriendlyName;
            public string DisplayType { get; }
            public string SerialNumberShort => Device.SerialNumberShort;

            public DeviceUIWrapper(Device device)
            {
                Device = device;
                // The display name is looked up once here; the indexer throws for a type missing
                // from TypeNameMap, which the filter in LoadDevices keeps out.
                DisplayType = TypeNameMap[device.DeviceType];
            }
        }

    }
}
