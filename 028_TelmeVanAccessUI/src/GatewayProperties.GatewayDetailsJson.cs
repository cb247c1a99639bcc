/*
 * Fills the gateway properties form from a device-info JSON string. UpdateUiWithJson first checks
 * that the nested gateway objects it relies on are present, and returns without touching the form
 * if any is missing. It then sets the read-only labels, showing UnknownDeviceInfoString for any
 * absent value. Unless asked for read-only fields only, it also loads the subnet mask and default
 * gateway and maps the reported discovery method onto the IP-mode combo box, the discovery label
 * and the shared _gateway object.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using Newtonsoft.Json;
using Zeroconf;
using TelmeVan.AccessUI.Properties;
using System.Linq;
using System.ServiceModel;
using TelmeVan.AccessUI.Service;

namespace TelmeVan.AccessUI
{
	using Resources = TelmeVan.AccessUI.Properties.Resources;
	public partial class GatewayProperties : PropertiesBase
	{
		/// <summary>
		/// Passing readOnlyFieldsOnly as true refreshes only the labels and leaves the editable IP
		/// settings, and _gateway.IpMode, as they were.
		/// </summary>
		private void UpdateUiWithJson(string jsonString,bool readOnlyFieldsOnly = false)
		{
            // The result is dynamic, so the checks and member reads below are resolved at run time
            // against the parsed JSON.
            dynamic obj = JsonConvert.DeserializeObject(jsonString);

			// Each later line reads through these objects, so stopping here means no label is
			// half-updated when the JSON is missing part of this structure.
			if (obj == null || obj.gatewayDeviceInfo == null || obj.gatewayDeviceInfo.gatewayParameters == null || obj.gatewayDeviceInfo.ipv4Interfaces == null || obj.gatewayDeviceInfo.ipv4Interfaces.ethernetProperties == null)
				return;

			dynamic gatewayInfo = obj.gatewayDeviceInfo;

            //read only fields
			_labelIpAddressOfGateway.Text = gatewayInfo.ipv4Interfaces.ethernetProperties.assignedIpAddr != null ? (string)gatewayInfo.ipv4Interfaces.ethernetProperties.assignedIpAddr : UnknownDeviceInfoString;

			// The serial number is upper-cased, so "ab12" is shown as "AB12".
			_labelSerialNumberOfGateway.Text = gatewayInfo.gatewayParameters.mainSn != null ? ((string)gatewayInfo.gatewayParameters.mainSn).ToUpper() : UnknownDeviceInfoString;

			_labelDeviceNameOfGateway.Text = gatewayInfo.gatewayParameters.deviceName ?? UnknownDeviceInfoString;
			// Unlike the other fields, fwVer is not checked above, so it is checked here along
			// with main.
			_labelSoftwareVersionOfGateway.Text = gatewayInfo.fwVer != null ? gatewayInfo.fwVer.main ?? UnknownDeviceInfoString : UnknownDeviceInfoString;
			_labelHardwareVersionOfGateway.Text = gatewayInfo.gatewayParameters.hwVer ?? UnknownDeviceInfoString;
			// mfgDt is turned into text before formatting, so it is passed as a string whatever
			// JSON type it was.
			_labelManufactureDateOfGateway.Text = (gatewayInfo.gatewayParameters.mfgDt != null) ? FormatDateString(gatewayInfo.gatewayParameters.mfgDt.ToString()) : UnknownDeviceInfoString;
			
			if (!readOnlyFieldsOnly)
			{
                //read write fields
			        if (gatewayInfo.gatewayIpModeConfig != null && gatewayInfo.gatewayIpModeConfig.discoveryMethod != null)
			        {
			          //subnet mask and gateway
                      SetSubnetMaskAndDefaultGateway((string)gatewayInfo.ipv4Interfaces.ethernetProperties.netmask, (string)gatewayInfo.ipv4Interfaces.ethernetProperties.defGatewayIpAddr);
                     // The match is exact and case-sensitive, so a value such as "DHCP" or
                     // "StaticIP" falls to the default branch.
                     switch ((string)gatewayInfo.gatewayIpModeConfig.discoveryMethod) 
                     {
                          case "staticIP":
                               // If the combo box has no tuple with the Static mode,
                               // FirstOrDefault yields null and that null becomes the selected
                               // item.
                               _comboBoxIpMode.SelectedItem = _comboBoxIpMode.Items.Cast<Tuple<String, Gateway.IpConfigurationMode>>().FirstOrDefault(s => s.Item2 == Gateway.IpConfigurationMode.Static);
                               _labelDiscoveryMethod.Text = Resources.GatewayProperties_UpdateUiWithJson_Static;
                               _gateway.IpMode = Gateway.IpConfigurationMode.Static;
                               break;
                          case "dhcp":
                               _comboBoxIpMode.SelectedItem = _comboBoxIpMode.Items.Cast<Tuple<String, Gateway.IpConfigurationMode>>().FirstOrDefault(s => s.Item2 == Gateway.IpConfigurationMode.Dhcp);
                               _labelDiscoveryMethod.Text = Resources.GatewayProperties_UpdateUiWithJson_DHCP;
                               _gateway.IpMode = Gateway.IpConfigurationMode.Dhcp;
                               break;
                          // Any discovery method other than the two above is treated as
                          // zero-config in the combo box, the label and _gateway.
                          default:
                               //Should be rec'd as configured.  If not properly configured, "HW" mode
                               _comboBoxIpMode.SelectedItem = _comboBoxIpMode.Items.Cast<Tuple<String, Gateway.IpConfigurationMode>>().FirstOrDefault(s => s.Item2 == Gateway.IpConfigurationMode.ZeroConfig);
                               _gateway.IpMode = Gateway.IpConfigurationMode.ZeroConfig;
                               _labelDiscoveryMethod.Text = Resources.GatewayProperties_UpdateUiWithJson_Zero_Config;
                               break;
                     }
			        }
				
			}
		}
	}
}
