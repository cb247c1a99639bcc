using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Windows.Forms;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The address helpers of the gateway dialog and the switches that enable its groups of
    /// controls while the gateway is authenticated, scanned and linked.
    /// </summary>
    public partial class GatewayProperties
    {
        /// <summary>
        /// The address in the "000.000.000.000" box, each part read without its padding; null when
        /// the box holds no valid address.
        /// </summary>
        private static IPAddress ParseMaskedIp(string maskedText)
        {
            string[] parts = (maskedText ?? string.Empty).Split('.').Select(p => p.Trim()).ToArray();
            byte[] bytes = new byte[4];
            if (parts.Length != 4)
            {
                return null;
            }
            for (int i = 0; i < 4; i++)
            {
                if (!byte.TryParse(parts[i], out bytes[i]))
                {
                    return null;
                }
            }
            return new IPAddress(bytes);
        }

        /// <summary>
        /// The address with each part padded to three digits, as the "000.000.000.000" mask of an
        /// address box shows it: "10.1.2.30" gives "010.001.002.030".
        /// </summary>
        public static string GetPaddedIpAddressString(string ipAddress)
        {
            return string.Join(".", ipAddress.Split('.').Select(p => p.Trim().PadLeft(3, '0')));
        }

        /// <summary>The subnet mask and default gateway the gateway reports become the gateway's.</summary>
        private void SetSubnetMaskAndDefaultGateway(string subnetMask, string defaultGateway)
        {
            IPAddress address;
            _gateway.SubnetMask = IPAddress.TryParse(subnetMask, out address) ? address : null;
            _gateway.DefaultGateway = IPAddress.TryParse(defaultGateway, out address) ? address : null;
        }

        /// <summary>Whether the checked devices fill all the links the gateway allows.</summary>
        private bool IsGatewayAtMaxLinks()
        {
            return GetSelectedLinkCount(true) >= _maxGatewayLinks;
        }

        /// <summary>
        /// The devices whose link box is checked: the known device of the row's serial number, or
        /// a new one made from the row.
        /// </summary>
        private List<EngageDeviceInfo> GetSelectedLinkedDevices()
        {
            return _dataGridViewDevices.Rows.Cast<DataGridViewRow>()
                .Where(row => (bool)row.Cells[_columnCheckBoxLink.Index].Value)
                .Select(row =>
                {
                    string serialNumber = row.Cells[_columnTextBoxSerialNumber.Index].Value.ToString();
                    return _allDevices.FirstOrDefault(d => string.Equals(d.SerialNumber, serialNumber, System.StringComparison.InvariantCultureIgnoreCase))
                           ?? new EngageDeviceInfo
                           {
                               AcrId = -1,
                               SerialNumber = serialNumber,
                               Name = row.Cells[_columnTextBoxDeviceName.Index].Value?.ToString() ?? string.Empty,
                               NamespaceId = -1,
                               LinkedGatewayId = -1,
                               DeviceType = GetDeviceTypeFromDeviceString(row.Cells[_columnTextBoxDeviceType.Index].Value.ToString())
                           };
                })
                .ToList();
        }

        /// <summary>Hides the authenticate button and its status once the gateway is online.</summary>
        private void HideAllAuthenticationUi()
        {
            _buttonAuthenticate.Visible = false;
            _labelAuthenticationStatus.Visible = false;
        }

        /// <summary>Whether the dialog may be cancelled (not while a new gateway authenticates).</summary>
        private bool CancelEnabled
        {
            set { _ButtonCancel.Enabled = value; }
        }

        /// <summary>The address mode and address of the gateway.</summary>
        private void IpControlsEnabled(bool enabled)
        {
            _comboBoxIpMode.Enabled = enabled;
            _maskedTextBoxIpAddress.Enabled = enabled;
        }

        /// <summary>The gateway's settings: time zone region and retry count.</summary>
        private void GatewayConfigurationControlsEnabled(bool enabled)
        {
            _comboBoxGmtRegion.Enabled = enabled;
            _comboBoxRetryCount.Enabled = enabled;
        }

        /// <summary>The address and port the gateway is reached at.</summary>
        private void IpAddressPortEnabled(bool enabled)
        {
            _maskedTextBoxIpAddress.Enabled = enabled;
            _textBoxPort.Enabled = enabled;
        }

        /// <summary>The scan button and the link boxes of the device list.</summary>
        private void ScanLinkUnlinkControlsEnabled(bool enabled)
        {
            _buttonScan.Enabled = enabled;
            _columnCheckBoxLink.ReadOnly = !enabled;
        }
    }
}
