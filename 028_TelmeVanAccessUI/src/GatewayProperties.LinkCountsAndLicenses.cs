/*
 * Decides whether the user may tick a device row in the gateway's device grid, and keeps the link
 * counter label current. A click in the link check box column runs UpdateCheckState, which checks
 * the scan-only rules, the gateway's link limit, the door limit of the PremiSys edition, the lock
 * license pool for the device type and, for offline doors, a confirmation prompt, and then flips
 * or keeps the box. License and door counts start from totals loaded once into fields where a
 * negative value means not yet loaded. They add rows newly ticked in the grid and subtract linked
 * rows that were unticked. Further helpers validate the port, test subnet masks, compare the
 * edited form with the stored gateway and check the user's permissions.
 */
using System;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common.Helper;
using TelmeVan.CustomValidation;
using TelmeVan.Common.Helper;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Licensing;
using TelmeVan.MasterConsole.Shared;
using TelmeVan.MasterConsole.Shared.Contracts.Host;
using TelmeVan.Premisys;
using TelmeVan.UITools.Controls;
using EngageADRL.Model.Base;
using EngageADRL.Model.Ddp;
using static TelmeVan.Premisys.Tables;
using TelmeVan.Access.Common;
using TelmeVan.Access;
using TelmeVan.AccessUI.Properties;

namespace TelmeVan.AccessUI
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    public partial class GatewayProperties : PropertiesBase
    {
        /// <summary>
        /// Reads the first eight characters as yyyyMMdd digits and returns a short date in the
        /// current culture; any characters after the eighth are ignored.
        /// </summary>
        private static string FormatDateString(string dateString)
        {
            // Empty or too short input yields the unknown-info text; non-digit characters still
            // make Int32.Parse throw, and an impossible month or day makes the DateTime
            // constructor throw.
            if (String.IsNullOrEmpty(dateString) || dateString.Length < 8)
            {
                return UnknownDeviceInfoString;
            }

            var date = new DateTime(Int32.Parse(dateString.Substring(0, 4)), Int32.Parse(dateString.Substring(4, 2)), Int32.Parse(dateString.Substring(6, 2)));
            return date.ToShortDateString();
        }

        private void _dataGridViewDevices_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            UpdateCheckState(e);
        }

        /// <summary>
        /// Counts every ticked row, including devices already linked, against the gateway maximum,
        /// shown as for example "3 / 16".
        /// </summary>
        private void UpdateSelectedLinkCount()
        {
            _labelLinkCount.Text = $"{GetSelectedLinkCount(true)} / {_maxGatewayLinks}";
        }

        /// <summary>
        /// With includePreviousLinks false, rows already in the linked-online state are skipped, so
        /// only new links are counted; a non-empty deviceType restricts the count to that type.
        /// Each row needs a bool in the check box cell and non-null state and type cells, or the
        /// cast or ToString throws.
        /// </summary>
        private int GetSelectedLinkCount(bool includePreviousLinks, string deviceType = "")
        {
            return _dataGridViewDevices.Rows.Cast<DataGridViewRow>().Count(s => (bool)s.Cells[_columnCheckBoxLink.Index].Value &&
                                                                                (includePreviousLinks || s.Cells[_columnTextBoxDeviceState.Index].Value.ToString() != LinkedOnlineDoorString) &&
                                                                                (deviceType == string.Empty || s.Cells[_columnTextBoxDeviceType.Index].Value.ToString() == deviceType));
        }

        /// <summary>
        /// Counts rows that are linked online now but have been unticked, that is, links about to
        /// be removed, optionally for one device type.
        /// </summary>
        private int GetUnselectedLinkedDeviceCount(string deviceType = "")
        {
            return _dataGridViewDevices.Rows.Cast<DataGridViewRow>().Count(s => !(bool)s.Cells[_columnCheckBoxLink.Index].Value && s.Cells[_columnTextBoxDeviceState.Index].Value.ToString() == LinkedOnlineDoorString &&
                                                                                (deviceType == string.Empty || s.Cells[_columnTextBoxDeviceType.Index].Value.ToString() == deviceType));
        }

        /// <summary>
        /// A double click is handled the same way as a single click.
        /// </summary>
        private void _dataGridViewDevices_CellContentDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            UpdateCheckState(e);
        }

        private void UpdateCheckState(DataGridViewCellEventArgs e)
        {
            // Ignores header clicks, clicks outside the link column and an empty grid.
            if (e.RowIndex < 0 || e.ColumnIndex != _columnCheckBoxLink.Index || _dataGridViewDevices.Rows.Count == 0)
            {
                return;
            }

            var currentCheckState = (bool)_dataGridViewDevices.Rows[e.RowIndex].Cells[_columnCheckBoxLink.Index].Value;
            var deviceState = _dataGridViewDevices.Rows[e.RowIndex].Cells[_columnTextBoxDeviceState.Index].Value.ToString();
            var deviceType = _dataGridViewDevices.Rows[e.RowIndex].Cells[_columnTextBoxDeviceType.Index].Value.ToString();

            // The box keeps its value in scan-only mode when the row is already linked or a second
            // new row is ticked. Otherwise it keeps its value when ticking would exceed the
            // gateway limit, the edition's door limit or the license pool, or when the user
            // declines the offline prompt. Short-circuit order matters: a failing check may show
            // its own message, so at most one message appears, and the offline prompt comes only
            // after all limits pass.
            if ((_scanOnly && (deviceState == LinkedOnlineDoorString || (!currentCheckState && GetSelectedLinkCount(false) > 0))) ||
                (!currentCheckState &&
                 (GetSelectedLinkCount(true) >= _maxGatewayLinks ||
                  !CanAddAcrToCurrentPremisysVersion(deviceType) ||
                  !IsLicenseAvailable(deviceType) ||
                  deviceState == OfflineDoorString && !DisplayOfflineDoorLinkMessageAndRequestStatus())))
            {
                // Writes back the stored value so the row keeps its state; RefreshEdit below then
                // discards what the click put into the editing control.
                _dataGridViewDevices.Rows[e.RowIndex].Cells[_columnCheckBoxLink.Index].Value = (bool)_dataGridViewDevices.Rows[e.RowIndex].Cells[_columnCheckBoxLink.Index].Value;
            }
            else
            {
                _dataGridViewDevices.Rows[e.RowIndex].Cells[_columnCheckBoxLink.Index].Value = (!((bool)_dataGridViewDevices.Rows[e.RowIndex].Cells[_columnCheckBoxLink.Index].Value));
            }

            _dataGridViewDevices.RefreshEdit();
            UpdateSelectedLinkCount();
        }

        private static bool IsSubnetMask(string ipAddress)
        {
            if (String.IsNullOrEmpty(ipAddress))
            {
                return false;
            }

            var re = new Regex(@"((128|192|224|240|248|252|254)\.0\.0\.0)|(255\.(((0|128|192|224|240|248|252|254)\.0\.0)|(255\.(((0|128|192|224|240|248|252|254)\.0)|255\.(0|128|192|224|240|248|252|254)))))");
            return re.IsMatch(ipAddress);
        }
        
        /// <summary>
        /// Setting Enabled raises EnabledChanged again, so the handler detaches itself first to
        /// avoid recursing. Any value assigned elsewhere is replaced: Scan stays enabled only while
        /// the gateway has room for links and no device fetch is running.
        /// </summary>
        private void _buttonScan_EnabledChanged(object sender, EventArgs e)
        {
            _buttonScan.EnabledChanged -= _buttonScan_EnabledChanged;
            _buttonScan.Enabled = !IsGatewayAtMaxLinks() && !_getAvailableDevices;
            _buttonScan.EnabledChanged += _buttonScan_EnabledChanged;
        }

        private void _customValidatorPort_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            // ParsePort returns -1 for an unparsable port, which fails validation.
            var port = NetworkHelper.ParsePort(_textBoxPort.Text);
            e.Valid = (port != -1);
        }

        /// <summary>
        /// A negative _acrCount means the total is not yet loaded; the first call queries Lookup
        /// and later calls reuse the cached value.
        /// </summary>
        private int GetAcrCount()
        {
            if (_acrCount < 0)
            {
                _acrCount = Lookup.GetTotalAcrCount();
            }

            return _acrCount;
        }

        /// <summary>
        /// Reads the NDE license total from application settings once, cached the same way as the
        /// ACR count.
        /// </summary>
        private int GetNdeLicenseCount()
        {
            if (_ndeLicenseCount < 0)
            {
                _ndeLicenseCount = ((IApplicationLicenseInfo)AppContext.One.Settings).TotalNdeLockLicenses;
            }

            return _ndeLicenseCount;

        }

        private int GetRmruLicenseCount()
        {
            if (_rmruLicenseCount < 0)
            {
                _rmruLicenseCount = ((IApplicationLicenseInfo)AppContext.One.Settings).TotalRmruLockLicenses;
            }

            return _rmruLicenseCount;
        }

        /// <summary>
        /// NDE, LE, Schlage Control and CTE share one stored NDE lock count, RMRU has its own, and
        /// any other type gives 0.
        /// </summary>
        private int GetActiveDeviceCount(string deviceType)
        {
            switch (deviceType)
            {
                case NdeDeviceTypeString:
                case LeDeviceTypeString:
                case SchlageControlDeviceTypeString:
                case CteDeviceTypeString:
                    if (_linkedNdeLockCount < 0)
                    {
                        _linkedNdeLockCount = Lookup.GetNdeLockCount();
                    }
                    return _linkedNdeLockCount;
                    case RmruDeviceTypeString:
                    if (_linkedRmruLockCount < 0)
                    {
                        _linkedRmruLockCount = Lookup.GetRmruLockCount();
                    }
                    return _linkedRmruLockCount;
                default:
                    return 0;
            }
        }
        
        private bool IsLicenseAvailable(string deviceType)
        {
            // A type outside both pools keeps 0 here, and DeviceCount also returns 0, so 0 < 0
            // fails and the license message is shown.
            var licenseCount = 0;
            switch (deviceType)
            {
                case NdeDeviceTypeString:
                case SchlageControlDeviceTypeString:
                case LeDeviceTypeString:
                case CteDeviceTypeString:
                    licenseCount = GetNdeLicenseCount();
                    break;
                case RmruDeviceTypeString:
                    licenseCount = GetRmruLicenseCount();
                    break;
            }

            // Example: 10 NDE licenses, 7 stored NDE-family locks, 3 new family ticks and 1
            // unticked LE link give 9, and 9 < 10 allows this tick; at 10 it is refused.
            var deviceCount = DeviceCount(deviceType);
            if (deviceCount < licenseCount)
            {
                return true;
            }

            DisplayLicenseMessage(licenseCount, deviceType);
            return false;
        }
        
        /// <summary>
        /// Projects the lock count after saving. The four NDE-family types draw on one pool, so new
        /// ticks minus removed links are summed across all four; RMRU is adjusted only for its own
        /// type.
        /// </summary>
        private int DeviceCount(string deviceType)
        {
            switch (deviceType)
            {
                case NdeDeviceTypeString:
                case SchlageControlDeviceTypeString:
                case LeDeviceTypeString:
                case CteDeviceTypeString:
                    return (GetActiveDeviceCount(deviceType) + GetSelectedLinkCount(false, NdeDeviceTypeString) - GetUnselectedLinkedDeviceCount(NdeDeviceTypeString) +
                            GetSelectedLinkCount(false, SchlageControlDeviceTypeString) - GetUnselectedLinkedDeviceCount(SchlageControlDeviceTypeString) +
                            GetSelectedLinkCount(false, LeDeviceTypeString) - GetUnselectedLinkedDeviceCount(LeDeviceTypeString) +
                            GetSelectedLinkCount(false, CteDeviceTypeString) - GetUnselectedLinkedDeviceCount(CteDeviceTypeString));
                case RmruDeviceTypeString:
                    return (GetActiveDeviceCount(deviceType) + GetSelectedLinkCount(false, deviceType) - GetUnselectedLinkedDeviceCount(deviceType));
                default:
                    return 0;
            }
        }

        private bool CanAddAcrToCurrentPremisysVersion(string deviceType)
        {
            // Editions other than the three PremiSys ID Access variants have no door cap.
            if (!(AppContext.One.IsPremiSysIDAccessEntree || AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging))
            {
                return true;
            }

            // RMRU and CTE devices are not counted against the door cap.
            if (deviceType == RmruDeviceTypeString || deviceType == CteDeviceTypeString)
            {
                return true;
            }

            // Example: Entree with 6 stored ACRs and 2 new NDE ticks gives 8, so 8 >= 8 refuses
            // the next tick and the message shows 8.
            var deviceCount = GetAcrCount() + GetSelectedLinkCount(false, NdeDeviceTypeString) - GetUnselectedLinkedDeviceCount(NdeDeviceTypeString) + GetSelectedLinkCount(false, SchlageControlDeviceTypeString) - GetUnselectedLinkedDeviceCount(SchlageControlDeviceTypeString) +
                              GetSelectedLinkCount(false, LeDeviceTypeString) - GetUnselectedLinkedDeviceCount(LeDeviceTypeString);

            if (AppContext.One.IsPremiSysIDAccessEntree && deviceCount >= 8)
            {
                DisplayPremisysVersionLicenseMessage(8);
                return false;
            }

            if ((AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging) && deviceCount >= 40)
            {
                DisplayPremisysVersionLicenseMessage(40);
                return false;
            }

            return true;
        }

        /// <summary>
        /// NDE, Schlage Control and LE are all named as NDE devices, and RMRU uses the exit-device
        /// text. Any other type, CTE included, keeps the generic device word.
        /// </summary>
        private static void DisplayLicenseMessage(int doorLimit, string deviceType)
        {
            var device = Resources.device;

            switch (deviceType)
            {
                case NdeDeviceTypeString:
                case SchlageControlDeviceTypeString:
                case LeDeviceTypeString:
                    device = NdeDeviceTypeString + Resources._device;
                    break;
                case RmruDeviceTypeString:
                    device = ResUI.ENGAGE_Exit_Device;
                    break;
            }

            MessageBox.Show(string.Format(Resources.Unable_to_select___Maximum_license_count_of___has_been_met_, doorLimit, device),
                string.Format(Resources._0__License_Limit_Exceeded, device),
                MessageBoxButtons.OK,
                MessageBoxIcon.Warning);
        }

        private static void DisplayPremisysVersionLicenseMessage(int doorLimit)
        {
            // The two newlines fill placeholder 0, splitting the message into paragraphs.
            MessageBox.Show(string.Format(Resources.Unable_to_select_ENGAGE_device__0_Maximum_PremiSys_door_count_of__1__has_been_met_, "\n\n", doorLimit),
                Resources.PremiSys_Door_Limit_Exceeded,
                MessageBoxButtons.OK,
                MessageBoxIcon.Warning);
        }

        private bool DisplayOfflineDoorLinkMessageAndRequestStatus()
        {
            var confirmation = MessageBox.Show(string.Format(ResUI.GatewayProperties_FdrLinkMessage, "\n\n"),
                ResUI.GatewayProperties_Link_Alert,
                MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            // Only Yes lets the offline door be ticked.
            return confirmation == DialogResult.Yes;
        }

        private bool HasGatewayConfigurationChanged()
        {
            // Region id is compared ignoring case and retry count as text; port and IP are parsed
            // from the boxes first. The retry combo needs a selection, or ToString throws.
            return !string.Equals(_gateway.TimeZoneRegionId, (string)_comboBoxGmtRegion.SelectedValue, StringComparison.OrdinalIgnoreCase) || 
                   !string.Equals(_gateway.RetryCount.ToString(), _comboBoxRetryCount.SelectedItem.ToString(), StringComparison.OrdinalIgnoreCase) ||
                   _gateway.Port != NetworkHelper.ParsePort(_textBoxPort.Text) || 
                   !Equals(_gateway.IpAddress, ParseMaskedIp(_maskedTextBoxIpAddress.Text));
        }

        private bool HasLinkedDevicesChanged()
        {
            // Sorting both serial lists makes row order irrelevant, though duplicates still count;
            // any added or removed device makes the result true.
            var selectedLinkedAcrs = GetSelectedLinkedDevices().Select(s => s.SerialNumber).OrderBy(s => s);
            var currentLinkedAcrs = _gateway.CurrentLinkedDevices.Select(s => s.SerialNumber).OrderBy(s => s);

            return !selectedLinkedAcrs.SequenceEqual(currentLinkedAcrs);
        }

        private bool UserHasEditPermission()
        {
            // Editing needs the EditHardware role and adding needs AddHardware, and both also need
            // operator permission on the gateway's node.
            return (((IsEditMode && Thread.CurrentPrincipal.IsInRole(RoleName.EditHardware)) ||
                     (!IsEditMode && Thread.CurrentPrincipal.IsInRole(RoleName.AddHardware))) &&
                    GroupSecurity.UserHasObjectPermission((int) _gateway.Node_ID, typeof (Gateway).ToString(), AccessPermissionType.Operator));
        }
    }
}
