/*
 * Handles the gateway properties dialog's work with a live gateway: authenticating it, reading its
 * identity and details, and building the grid of devices that can be linked to it. Every gateway
 * query borrows a client from GatewayManagementServiceClientFactory.One for a single call. Slow
 * operations run as flag-plus-counter pairs: a Set...Timer method raises a flag and zeroes its
 * counter, and _timerGatewayUpdate_Tick polls the service on later ticks until it gets a result or
 * gives up. _gatewayDeviceId and _gatewayOnline cache the authentication and online state shared
 * by the helpers, the tick handler and the tab-change handler.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.GatewayManagement;
using TelmeVan.Access.Common.Helper;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Sydero.Gateway;
using TelmeVan.Common.Data;
using TelmeVan.Common.Database;
using TelmeVan.Common.Security;

namespace TelmeVan.AccessUI
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    public partial class GatewayProperties : PropertiesBase
    {
        #region Button Event Handlers

        /// <summary>
        /// Allows the user to change the IP Address of the gateway.
        /// </summary>
        private void _buttonAuthenticate_Click(object sender, EventArgs e)
        {
            IPAddress ipaddress = null;
            // The masked box text is parsed here. A null result makes the Equals check below
            // false, so the dialog then treats the entry as a new address.
            ipaddress = ParseMaskedIp(_maskedTextBoxIpAddress.Text);
            var port = NetworkHelper.ParsePort(_textBoxPort.Text);
            // A label still showing the unknown placeholder means no endpoint is known yet, so the
            // discovery dialog gets null instead of that placeholder text.
            var currentEndpointAddress = (this._labelIpAddressOfGateway.Text != UnknownDeviceInfoString) ? this._labelIpAddressOfGateway.Text : null;
            // True only in edit mode and only when both the typed IP and the typed port match the
            // gateway being edited.
            var isCurrentAddress = IsEditMode && _gateway.IpAddress.Equals(ipaddress) && _gateway.Port == port;

            var discovery = new NetworkDiscoveryDialog(NetworkDeviceType.Gateway, ipaddress, port, currentEndpointAddress, isCurrentAddress);
            discovery.ShowDialog();

            // Nothing changes unless the discovery dialog reports that it started authentication;
            // a cancelled or failed discovery leaves every field as it was.
            if (discovery.ResultSuccessfullyInitiatedAuthentication)
            {
                _labelIpAddressOfGateway.Text = string.Format("{0}:{1}", discovery.ResultIpAddress, discovery.ResultPort);
                // The masked box is refilled through GetPaddedIpAddressString rather than with the
                // raw address text.
                _maskedTextBoxIpAddress.Text = GetPaddedIpAddressString(discovery.ResultIpAddress.ToString());
                _textBoxPort.Text = discovery.ResultPort.ToString();
                // Clearing the cached id means no earlier authentication is reused; the tick
                // handler and IsAuthenticated must fetch a new id from the gateway.
                _gatewayDeviceId = string.Empty;
                // Starts the authentication polling in _timerGatewayUpdate_Tick, which turns the
                // buttons and cursor into the waiting state.
                SetGatewayAuthInfoTimer(true);
            }
        }

        /// <summary>
        /// Calls the gateway to request gateway authentication.
        /// </summary>
        private static string GetGatewayIdAfterAuthentication(string ipAddress)
        {
            // The checked-out client is disposed by the using block once the call returns or
            // throws; the sibling helpers below follow the same pattern.
            using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                // Callers treat a null or empty result as "not authenticated" and any other value
                // as the gateway's device id.
                return borrowed.Value.IsGatewayAuthenticated(ipAddress);
            }
        }

        /// <summary>
        /// Checks to see if the gateway is online.
        /// </summary>
        private static bool IsGatewayOnline(string ipAddress)
        {
            using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return borrowed.Value.IsGatewayConnected(ipAddress);
            }
        }

        /// <summary>
        /// Checks to see if the gateway is fdr'ed.
        /// </summary>
        private static bool IsGatewayFdred(string ipAddress)
        {
            // A null address returns false without contacting the service; ResetGatewayFdrFlag and
            // the link-batch helper below use the same guard.
            if (ipAddress == null)
            {
                return false;
            }

            using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return borrowed.Value.IsGatewayFactoryDefaultReset(ipAddress);
            }
        }

        /// <summary>
        /// Checks to see if the link command batch has finished on the gateway.
        /// </summary>
        private static bool IsLinkCommandBatchFinished(string ipAddress)
        {
            if (ipAddress == null)
            {
                return false;
            }

            using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return borrowed.Value.IsLinkCommandBatchFinished(ipAddress);
            }
        }

        /// <summary>
        /// Resets the Fdr flag on the gateway.
        /// </summary>
        public static bool ResetGatewayFdrFlag(string ipAddress)
        {
            if (ipAddress == null)
            {
                return false;
            }

            using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                return borrowed.Value.ResetGatewayFdrFlag(ipAddress);
            }
        }

        /// <summary>
        /// Gets the unsuccessful link request device id list from the gateway.
        /// </summary>
        public static List<string> GetUnsuccessfulLinkRequestDeviceIdList(string ipAddress)
        {
            if (ipAddress == null)
            {
                // Null here means "no address" and is distinct from an empty list returned by the
                // gateway.
                return null;
            }

            using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                // The service result is copied into a new List, so callers can change it without
                // touching the service's array.
                return borrowed.Value.GetUnsuccessfulLinkRequestDeviceIdList(ipAddress).ToList();
            }
        }

        /// <summary>
        /// Loads the devices currently linked to this gateway.
        /// </summary>
        private void LoadCurrentLinkedDevices()
        {
            // Only devices whose LinkedGatewayId equals this gateway's Node_ID are loaded, and
            // each is added checked. The cell order (checkbox, name, hardware name, state, serial,
            // type, AcrId, namespace) must match the grid columns and the Rows.Add call in the
            // scan region of the tick handler.
            foreach (var device in _allDevices.Where(s => s.LinkedGatewayId == _gateway.Node_ID))
            {
                // Add linked device
                _dataGridViewDevices.Rows.Add(true,
                                              device.Name,
                                              device.HardwareName ?? string.Empty,
                                              GetDeviceStateString(device),
                                              device.SerialNumber ?? string.Empty,
                                              GetDeviceTypeFromNamespaceId(device.NamespaceId),
                                              device.AcrId,
                                              device.NamespaceId);

                // Copies the database names and serial into the matching entry of
                // _gateway.CurrentLinkedDevices, matched by AcrId, so that list holds the same
                // text as the grid. Grid devices with no matching entry are left unchanged.
                var linkedDevice = _gateway.CurrentLinkedDevices.FirstOrDefault(s => s.AcrId == device.AcrId);
                if (linkedDevice != null)
                {
                    linkedDevice.Name = device.Name;
                    linkedDevice.HardwareName = device.HardwareName ?? string.Empty;
                    linkedDevice.SerialNumber = device.SerialNumber ?? string.Empty;
                }
            }

            // The checked rows are grouped by sorting first, and only then is the selection count
            // refreshed, so the count is taken from the final grid.
            SortGridByCheckbox();
            UpdateSelectedLinkCount();
        }

        /// <summary>
        /// Asks the gateway to scan for the devices available to it.
        /// </summary>
        private void RequestAvailableDevicesFromGateway()
        {
            // Only a gateway that is both authenticated and online can scan; otherwise the button
            // does nothing and no polling starts.
            if (!IsAuthenticatedAndOnline())
            {
                return;
            }
            // The polling flag is raised before the commands go out; the tick handler waits
            // several ticks before its first read, which gives the gateway time to respond.
            SetAvailableDevicesTimer(true);

            using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
            {
                // Old scan records are deleted before the new scan command, so the tick handler's
                // read cannot return results from an earlier scan.
                borrowed.Value.DeleteAllEdgeDeviceScanListInfoRecords(_gateway.EndPointAddress);
                borrowed.Value.ExecuteEdgeDeviceScanListCommand(_gateway.EndPointAddress);
            }
        }

        /// <summary>
        /// Sets all of the read only gateway labels to
        /// specific text, defaulting to <unknown>.
        /// </summary>
        private void SetAllReadOnlyGatewayLabels(string text = UnknownDeviceInfoString)
        {
            // The default parameter has to be a compile-time constant, which is why
            // UnknownDeviceInfoString is used directly as the default.
            _labelSerialNumberOfGateway.Text = text;
            _labelDeviceNameOfGateway.Text = text;
            _labelIpAddressOfGateway.Text = text;
            _labelSoftwareVersionOfGateway.Text = text;
            _labelHardwareVersionOfGateway.Text = text;
            _labelManufactureDateOfGateway.Text = text;
        }
        #endregion

        #region Internal Operation Helpers

        /// <summary>
        /// Returns true straight from the cached _gatewayDeviceId when one is present and asks the
        /// gateway only when the cache is empty. A successful answer is cached for later calls.
        /// </summary>
        private bool IsAuthenticated()
        {
            if (string.IsNullOrEmpty(_gateway.EndPointAddress))
            {
                return false;
            }

            // Check to see if we already have the id
            if (!string.IsNullOrEmpty(_gatewayDeviceId))
            {
                return true;
            }

            // Else request the id from the gateway
            _gatewayDeviceId = GetGatewayIdAfterAuthentication(_gateway.EndPointAddress);

            return !string.IsNullOrEmpty(_gatewayDeviceId);
        }

        /// <summary>
        /// Stores the factory-reset state it reads in _gateway.IsFdred before returning it, so the
        /// gateway object always holds the latest value read.
        /// </summary>
        private bool IsFdred()
        {
            if (string.IsNullOrEmpty(_gateway.EndPointAddress))
            {
                return false;
            }

            _gateway.IsFdred = IsGatewayFdred(_gateway.EndPointAddress);
            return _gateway.IsFdred;
        }


        /// <summary>
        /// Treats a null or empty endpoint as "not finished", then passes the endpoint to the
        /// static overload.
        /// </summary>
        private bool IsLinkCommandBatchFinished()
        {
            if (string.IsNullOrEmpty(_gateway.EndPointAddress))
            {
                return false;
            }

            return IsLinkCommandBatchFinished(_gateway.EndPointAddress);
        }

        /// <summary>
        /// Null means there is no endpoint to ask, and callers must handle that case apart from an
        /// empty list.
        /// </summary>
        private List<string> GetUnsuccessfulLinkRequestDeviceIdList()
        {
            if (string.IsNullOrEmpty(_gateway.EndPointAddress))
            {
                return null;
            }

            return GetUnsuccessfulLinkRequestDeviceIdList(_gateway.EndPointAddress);
        }

        /// <summary>
        /// The cached answer is reused only if an id is cached, the gateway was last seen online
        /// and no refresh was forced; otherwise both values are fetched again. The cached id is
        /// overwritten even when the new result is empty.
        /// </summary>
        private bool IsAuthenticatedAndOnline(bool forceRefresh = false)
        {
            if (string.IsNullOrEmpty(_gateway.EndPointAddress))
            {
                return false;
            }

            // Check to see if we already have the id
            if (!string.IsNullOrEmpty(_gatewayDeviceId) && _gatewayOnline && !forceRefresh)
            {
                return true;
            }

            // First need to see if the gateway is authenticated
            _gatewayDeviceId = GetGatewayIdAfterAuthentication(_gateway.EndPointAddress);

            // Make sure the gateway is online and we got an id
            RefreshConnectedState();
            // The online state is read after RefreshConnectedState runs, and the result is stored
            // in _gatewayOnline for the tick handler and later calls.
            _gatewayOnline = IsGatewayOnline(_gateway.EndPointAddress);

            return !string.IsNullOrEmpty(_gatewayDeviceId) && _gatewayOnline;
        }

        #endregion

        /// <summary>
        /// Scans for all available devices to allow for linking.
        /// </summary>
        private void _buttonScan_Click(object sender, EventArgs e)
        {
            // Unchecked rows are cleared first, so after a scan the grid holds the checked rows
            // plus the new scan results, which arrive unchecked.
            RemoveUncheckedItems();
            RequestAvailableDevicesFromGateway();
        }

        /// <summary>
        /// The timer function (should be wired up to a timer event) with code to
        /// make the UI refresh and change as needed while authenticating or
        /// updating fields.
        /// </summary>
        private void _timerGatewayUpdate_Tick(object sender, EventArgs e)
        {
            #region Check if we need to wait for authentication

            // The counter starts at 0 from SetGatewayAuthInfoTimer, and the check below needs it
            // to be above 5, so the first query happens on the seventh tick. Queries then run on
            // every tick up to the twentieth, when the counter reaches 20 and the failure path
            // runs.
            if (_getGatewayAuthInfo)
            {
                // Wait 5 seconds to check for the serial number to 
                // see if the authentication went through
                if (_getGatewayAuthRetryCount > 5)
                {
                    try
                    {
                        // The endpoint is rebuilt from the text boxes, which the discovery result
                        // filled in, because _gateway still holds its old address until
                        // authentication succeeds.
                        var ipaddress = NetworkDiscoveryDialog.ParseIp(_maskedTextBoxIpAddress.Text);
                        var port = NetworkHelper.ParsePort(_textBoxPort.Text);
                        var endpoint = string.Format("{0}:{1}", ipaddress, port);

                        _gatewayDeviceId = GetGatewayIdAfterAuthentication(endpoint);
                        if (!string.IsNullOrEmpty(_gatewayDeviceId))
                        {
                            _labelSerialNumberOfGateway.Text = _gatewayDeviceId.ToUpper();

                            // Passing success=true stops polling, hides the authenticate button
                            // and shows the success message. That reset also keeps the counter
                            // from reaching the 20-tick failure branch.
                            SetGatewayAuthInfoTimer(false, true);

                            var deviceEndpoint = NetworkHelper.ParseDeviceEndPoint(endpoint);
                            if (deviceEndpoint.IpAddress != null)
                            {
                                // The gateway's address is replaced only when the endpoint parses
                                // to an IP; an unparsable endpoint keeps the old IP but still
                                // updates the port.
                                _gateway.IpAddress = deviceEndpoint.IpAddress;
                            }

                            // A port reported as -1 by the parser falls back to 443; any other
                            // parsed port, for example 8443, is kept.
                            _gateway.Port = (deviceEndpoint.Port != -1) ? deviceEndpoint.Port : 443;

                            // Asks for the gateway details; the JSON region later in this handler
                            // polls for the answer while _getGatewayDetailsJson is set.
                            RequestGatewayDetailsJson(true);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Service and parse errors are reported but do not stop the polling; the
                        // next tick tries again until the retry limit is reached.
                        AppContext.One.ExHandler.Handle(ex);
                    }
                }

                // The counter grows on every tick, including the waiting ticks. After a success it
                // grows from the reset value of 0, which does no harm because the flag is already
                // cleared.
                _getGatewayAuthRetryCount++;

                // If after 20 seconds we don't have anything then close out
                if (_getGatewayAuthRetryCount >= 20)
                {
                    SetGatewayAuthInfoTimer(false);
                }
            }
            #endregion

            #region Get Available Devices

            // Uses the same schedule as authentication: reads start on the seventh tick after
            // SetAvailableDevicesTimer(true) and polling stops on the twentieth.
            if (_getAvailableDevices)
            {
                // Wait 5 seconds for the conversation to occur on the gateway
                if (_getAvailableDevicesRetryCount > 5)
                {
                    try
                    {
                        using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
                        {
                            GatewayScanDeviceInfo[] scannedInfo =
                                borrowed.Value.GetAllEdgeDeviceScanListInfoRecords(_gateway.EndPointAddress);
                            // An empty or null record set is not treated as an answer, so polling
                            // continues until records appear or the retry limit is reached.
                            if (scannedInfo != null && scannedInfo.Any())
                            {
                                foreach (GatewayScanDeviceInfo scanInfo in scannedInfo)
                                {
                                    // Finds a known device by serial number, ignoring case; null
                                    // means the scanned device is not in the database yet.
                                    EngageDeviceInfo selectedInfo =
                                        _allDevices.FirstOrDefault(
                                            s => string.Equals(s.SerialNumber, scanInfo.MainSn, StringComparison.InvariantCultureIgnoreCase));
                                    string deviceType = GetDeviceTypeFromRequest(scanInfo.ModelType);
                                    // Because && binds tighter than ||, the rule reads: type known
                                    // AND (no database record OR (the record is unlinked or linked
                                    // here AND the user has View permission for the record's
                                    // namespace)). For example, a record with LinkedGatewayId 7 is
                                    // skipped when this gateway's Node_ID is 3, and a record with
                                    // namespace -1 needs no permission check.
                                    if (deviceType != UnknownDeviceTypeString
                                        &&
                                        (selectedInfo == null ||
                                         (selectedInfo.LinkedGatewayId == -1 ||
                                          selectedInfo.LinkedGatewayId == _gateway.Node_ID)
                                         &&
                                         // And validate that the current user still has permission to access this lock type
                                         (selectedInfo.NamespaceId == -1
                                          ||
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.NdeLock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(EngageLock).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.LinkedNdeLock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(LinkedEngageLockNde).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.LinkedSchlageControl ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(LinkedEngageLockSc).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.LinkedLELock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(LinkedEngageLockLe).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.UnlinkedNdeLock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(UnlinkedEngageLockNde).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.UnlinkedSchlageControl ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(UnlinkedEngageLockSc).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.UnlinkedLELock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(UnlinkedEngageLockLe).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.LinkedRmruLock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(LinkedEngageLockRmru).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.UnlinkedRmruLock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(UnlinkedEngageLockRmru).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.LinkedCteLock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(LinkedEngageLockCte).ToString(),
                                                                                 AccessPermissionType.View))
                                          &&
                                          (selectedInfo.NamespaceId != NameSpaceIdEnum.UnlinkedCteLock ||
                                           GroupSecurity.UserHasObjectPermission(selectedInfo.AcrId,
                                                                                 typeof(UnlinkedEngageLockCte).ToString(),
                                                                                 AccessPermissionType.View)))))
                                    {
                                        // First see if we have the device already in grid (has to match by serial number)
                                        DataGridViewRow rowWhereItemExists =
                                            _dataGridViewDevices.Rows.Cast<DataGridViewRow>()
                                                .FirstOrDefault(
                                                    s =>
                                                    string.Equals((string) s.Cells[_columnTextBoxSerialNumber.Index].Value,
                                                                  scanInfo.MainSn, StringComparison.InvariantCultureIgnoreCase));

                                        // Update the device name with the one reported by the gateway
                                        if (rowWhereItemExists != null)
                                        {
                                            // An existing row keeps its checkbox and other cells;
                                            // only the device-name column is updated with the
                                            // gateway's report.
                                            rowWhereItemExists.Cells[_columnTextBoxDeviceName.Index].Value = scanInfo.DeviceName;
                                        }
                                            // And if the device is new, we need to add items to the list
                                        else
                                        {
                                            // A new row is always added unchecked. AcrId and
                                            // namespace are -1 when the database has no record,
                                            // and the name cell stays empty unless a record with a
                                            // real namespace exists.
                                            _dataGridViewDevices.Rows.Add(false,
                                                                          (selectedInfo != null && selectedInfo.NamespaceId != -1)
                                                                              ? selectedInfo.Name
                                                                              : string.Empty,
                                                                          scanInfo.DeviceName,
                                                                          GetDeviceStateString(selectedInfo),
                                                                          scanInfo.MainSn,
                                                                          deviceType,
                                                                          (selectedInfo != null) ? selectedInfo.AcrId : -1,
                                                                          (selectedInfo != null) ? selectedInfo.NamespaceId : -1);
                                        } // end of - if not matched by serial number then add
                                    } // end of - linkable devices
                                } // end for - gateway scan device info array

                                // Runs only after a non-empty scan result, so the grid is
                                // reordered and polling stops once per successful read.
                                SortGridByCheckbox();
                                MovedUncheckedLinkedItemsToTop();
                                SetAvailableDevicesTimer(false);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        AppContext.One.ExHandler.Handle(ex);
                    }
                }

                // This counter also grows during the wait ticks; reaching 20 ends the scan
                // quietly, with no message.
                _getAvailableDevicesRetryCount++;

                // If after 20 seconds we don't have anything then close out
                if (_getAvailableDevicesRetryCount >= 20)
                {
                    SetAvailableDevicesTimer(false);
                }
            }
            #endregion

            #region Wait for Gateway Details Json string

            // Polls on the same schedule as the other regions, starting on the seventh tick after
            // SetGatewayDetailsJsonTimer(true).
            if (_getGatewayDetailsJson)
            {
                // Wait 5 seconds to get the Json string
                if (_getGatewayDetailsJsonRetryCount > 5)
                {
                    try
                    {
                        using (var borrowed = GatewayManagementServiceClientFactory.One.CheckoutService())
                        {
                            string gatewayJson =
                                borrowed.Value.GetGatewayInformationJsonRecord(_gateway.EndPointAddress);
                            // A null result means no answer yet, so polling continues. An empty
                            // string makes the handler call RequestGatewayDetailsJson(true) again,
                            // and any other text is taken as the final JSON.
                            if (gatewayJson != null)
                            {
                                if (gatewayJson == string.Empty)
                                {
                                    RequestGatewayDetailsJson(true);
                                }
                                else
                                {
                                    SetGatewayDetailsJsonTimer(false);
                                    _gatewayJson = gatewayJson;
                                    // The local time is recorded with the JSON so later code knows
                                    // when the details were fetched.
                                    _gatewayJsonTime = DateTime.Now;
                                    UpdateUiWithJson(_gatewayJson, false);
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        AppContext.One.ExHandler.Handle(ex);
                    }
                }

                // A timeout only clears the flag; any details already shown stay on screen.
                _getGatewayDetailsJsonRetryCount++;

                // If after 20 seconds we don't have anything then close out
                if (_getGatewayDetailsJsonRetryCount >= 20)
                {
                    SetGatewayDetailsJsonTimer(false);
                }
            }

            #endregion

            #region Check if Authentication is in progress

            // Runs on every tick, apart from the polling regions above, once an id is cached and
            // the IP label shows a real address.
            if (!string.IsNullOrEmpty(_gatewayDeviceId) && // Already authenticated
                !string.IsNullOrEmpty(_labelIpAddressOfGateway.Text) && // We have an ip address
                _labelIpAddressOfGateway.Text != UnknownDeviceInfoString)
            {
                // Runs only on ticks whose wall-clock second is a multiple of ten, so how often
                // the check fires depends on the timer interval, not on a counter.
                if (DateTime.Now.Second % 10 == 0)
                {
                    _gatewayOnline = IsGatewayOnline(_gateway.EndPointAddress);
                    if (_gatewayOnline)
                    {
                        // The authentication prompts are hidden once the gateway reports online;
                        // an offline result changes only _gatewayOnline.
                        HideAllAuthenticationUi();
                    }
                } // end of - check gateway online every 10 seconds
            } // end of - check if authentication is in progress
            #endregion
        }

        /// <summary>
        /// Sets whether or not we are in communication with the gateway to get device information
        /// </summary>
        private void SetAvailableDevicesTimer(bool enabled)
        {
            // Setting the flag in either direction also zeroes the counter, so each new scan
            // starts with the full waiting period.
            _getAvailableDevices = enabled;
            _getAvailableDevicesRetryCount = 0;
            _buttonScan.Enabled = !enabled;
            // The scan button is disabled and shows the scanning text while polling runs, which
            // stops a second scan from starting during the current one.
            _buttonScan.Text = (!enabled) ? Resources.Scan : Resources.Scanning___;

            _tabPageLockAssignment.UseWaitCursor = enabled;
            _dataGridViewDevices.Cursor = Cursor;
        }

        /// <summary>
        /// Sets whether or not we are in communication with the gateway to authenticate.
        /// </summary>
        private void SetGatewayAuthInfoTimer(bool enabled, bool success = false)
        {
            // The counter is reset here as well, which is why a success sets the flag and counter
            // inside the tick before that handler's own increment.
            _getGatewayAuthInfo = enabled;
            _getGatewayAuthRetryCount = 0;
            _buttonAuthenticate.Enabled = !enabled;
            _TabPageMain.UseWaitCursor = enabled;
            _buttonAuthenticate.Cursor = Cursor;

            if (enabled)
            {
                _buttonAuthenticate.Text = AuthenticatingString;
                // When a new gateway is being added, Cancel is locked for as long as
                // authentication runs and is unlocked again only on failure.
                if (!IsEditMode)
                {
                    CancelEnabled = false;
                }
            }
            else
            {
                // Disabling without success is the timeout path from the tick handler and always
                // shows the error box.
                if (!success)
                {
                    _buttonAuthenticate.Text = AuthenticateString;
                    if (!IsEditMode)
                    {
                        CancelEnabled = true;
                    }

                    MessageBox.Show(Resources.Unable_to_complete_Gateway_authentication, Resources.Authentication_Failed,
                                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                else
                {
                    _labelAuthenticationStatus.Text = Resources.This_gateway_has_been_successfully_authenticated;
                    _buttonAuthenticate.Visible = false;

                    MessageBox.Show(Resources.The_gateway_was_successfully_authenticated_, Resources.Authentication_Success,
                                    MessageBoxButtons.OK, MessageBoxIcon.Information);

                    // This flag makes _TabControlProperties_SelectedIndexChanged skip re-enabling
                    // the main-page controls that are switched off on the lines below.
                    _authenticatedInThisEditFlag = true;
                    IpControlsEnabled(false);
                    GatewayConfigurationControlsEnabled(false);
                    IpAddressPortEnabled(false);
                }
            }
        }

        /// <summary>
        /// Clears or raises the details-JSON flag and zeroes its counter; the tick handler's JSON
        /// region reads both.
        /// </summary>
        private void SetGatewayDetailsJsonTimer(bool enabled)
        {
            _getGatewayDetailsJson = enabled;
            _getGatewayDetailsJsonRetryCount = 0;
        }


        /// <summary>
        /// Maps the model string reported by a gateway scan to a display type. The match is exact
        /// and case-sensitive, so "NDE" returns the unknown type, and scan rows with an unknown
        /// type are dropped in the tick handler.
        /// </summary>
        private static string GetDeviceTypeFromRequest(string deviceString)
        {
            switch (deviceString)
            {
                case "nde":
                case "ndeb":
                    return NdeDeviceTypeString;
                case "control":
                case "controlb":
                case "controlbm":
                    return SchlageControlDeviceTypeString;
                case "leb":
                case "le":
                    return LeDeviceTypeString;
                case "rmru":
                    return RmruDeviceTypeString;
                case "cte":
                    return CteDeviceTypeString;
                default:
                    return UnknownDeviceTypeString;
            }
        }

        /// <summary>
        /// Turns the display type strings back into the device-type enum. Any string that matches
        /// no case, including the unknown type, comes back as NdeLock.
        /// </summary>
        private static EngageDeviceInfo.EngageDeviceType GetDeviceTypeFromDeviceString(string deviceString)
        {
            switch (deviceString)
            {
                case NdeDeviceTypeString:
                    return EngageDeviceInfo.EngageDeviceType.NdeLock;
                case SchlageControlDeviceTypeString:
                    return EngageDeviceInfo.EngageDeviceType.SchlageControl;
                case LeDeviceTypeString:
                    return EngageDeviceInfo.EngageDeviceType.LeLock;
                case RmruDeviceTypeString:
                    return EngageDeviceInfo.EngageDeviceType.Rmru;
                case CteDeviceTypeString:
                    return EngageDeviceInfo.EngageDeviceType.Cte;
                default:
                    return EngageDeviceInfo.EngageDeviceType.NdeLock;
            }
        }

        /// <summary>
        /// Groups namespace ids by display type; for example 184 and 185 both return the Schlage
        /// Control string. Ids outside the listed cases, including -1 for scanned devices with no
        /// record, return the unknown type.
        /// </summary>
        private static string GetDeviceTypeFromNamespaceId(short namespaceId)
        {
            switch (namespaceId)
            {
                case 170:
                case 182:
                case 183:
                    return NdeDeviceTypeString;
                case 184:
                case 185:
                    return SchlageControlDeviceTypeString;
                case 186:
                case 187:
                    return LeDeviceTypeString;
                case 210:
                case 211:
                    return RmruDeviceTypeString;
                case 212:
                case 213:
                    return CteDeviceTypeString;
                default:
                    return UnknownDeviceTypeString;
            }
        }

        /// <summary>
        /// Converts the device's namespace to a displayable state string.
        /// </summary>
        private static string GetDeviceStateString(EngageDeviceInfo deviceInfo)
        {
            // A device with no database record is shown as new.
            if (deviceInfo == null)
            {
                // No AcrObject
                return NewDeviceString;
            }

            // we have an AcrObject
            switch (deviceInfo.NamespaceId)
            {
                // The state depends only on the id. The first id of each pair in
                // GetDeviceTypeFromNamespaceId (182, 184, 186, 210, 212) gives the linked-online
                // text, the second id gives the unlinked-online text, and 170 alone gives the
                // offline text.
                case 170:
                    // Not linked but Acr obj
                    return OfflineDoorString;
                case 182:
                case 184:
                case 186:
                case 210:
                case 212:
                    return LinkedOnlineDoorString;
                case 183:
                case 185:
                case 187:
                case 211:
                case 213:
                    return UnlinkedOnlineDoorString;
                default:
                    return UnknownDeviceTypeString;
            }
        }

        /// <summary>
        /// The static overload is called with the raw endpoint. A null endpoint returns false,
        /// which keeps the scan, link and unlink controls disabled on every tab.
        /// </summary>
        private void _TabControlProperties_SelectedIndexChanged(object sender, EventArgs e)
        {
            // First, if the link commands are not yet finished, disable the ui
            if (!IsLinkCommandBatchFinished(_gateway.EndPointAddress))
            {
                ScanLinkUnlinkControlsEnabled(false);
                return;
            }

            // Else, enable them
            ScanLinkUnlinkControlsEnabled(true);

            // Then, fire off the rest
            if (_TabControlProperties.SelectedTab == _tabPageLockAssignment)
            {
                // Opening the lock-assignment tab may contact the gateway, because
                // IsAuthenticatedAndOnline queries it whenever its cache is not valid.
                _buttonScan.Enabled = IsAuthenticatedAndOnline();
                // When editing (and not scan-only), changes to the gateway configuration and
                // changes to the linked devices exclude each other. Once one kind of change is
                // made, the controls for the other kind are disabled when the user switches to its
                // tab.
                if (IsEditMode && !_scanOnly)
                {
                    // Disable editing if a change has already made
                    ScanLinkUnlinkControlsEnabled(!HasGatewayConfigurationChanged());
                }
            }
            else if (_TabControlProperties.SelectedTab == _TabPageMain && IsEditMode && !_scanOnly &&
                     !_authenticatedInThisEditFlag)
            {
                // Disable link/unlink activity on main gateway page if change on other tab has been made
                bool isEnabled = !HasLinkedDevicesChanged();
                // After a fresh authentication in this edit, this branch is skipped, so the
                // controls SetGatewayAuthInfoTimer disabled stay disabled.
                GatewayConfigurationControlsEnabled(isEnabled);
                IpAddressPortEnabled(isEnabled);
            }
        }

        /// <summary>
        /// Sets up the filter search control.
        /// </summary>
        private void SetupSearchControl()
        {
            // Sets the colours and font style before InitControl and attaches the handlers
            // afterwards. Calling this method twice would attach each handler twice.
            _ucFilterSearch.ForeColor = Color.DarkGray;
            _ucFilterSearch.BackColor = Color.White;
            _ucFilterSearch.FontStyle = FontStyle.Italic;
            _ucFilterSearch.InitControl();

            _ucFilterSearch.CtrlTextChanged += UcFilterSearchCtrlTextChanged;
            _ucFilterSearch.CtrlLeave += UcFilterSearchCtrlLeave;
        }

        private void UcFilterSearchCtrlLeave(object sender, EventArgs e)
        {
            try
            {
                // Leaving the search box makes every grid row visible again, so a filter lasts
                // only while that box has focus.
                foreach (DataGridViewRow row in _dataGridViewDevices.Rows)
                {
                    row.Visible = true;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                // After reporting the error, the dialog's shared error handling also runs, which
                // goes beyond the exception report alone.
                HandlePropertiesDialogError();
            }
        }

        private void UcFilterSearchCtrlTextChanged(object sender, EventArgs e)
        {
            try
            {
                // Reuses the card dialog's static filter routine on this grid, so filtering
                // behaves the same way in both dialogs.
                TelmeVan.AccessUI.PropertiesDialogs.CardProperties.ApplyFilter(_dataGridViewDevices, _ucFilterSearch);
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }
    }
}
