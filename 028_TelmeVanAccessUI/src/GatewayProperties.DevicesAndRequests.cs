using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Linq;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Common.ArgsBases;
using TelmeVan.Access.Common.GatewayManagement;
using TelmeVan.Access.Common.GatewayManagement.Commands;
using TelmeVan.Licensing;
using TelmeVan.Premisys;
using Newtonsoft.Json;

namespace TelmeVan.AccessUI {
    /// <summary>
    /// Property Sheet for Gateway
    /// <seealso cref="TelmeVan.Access.Premisys.AccessControlUnit" />
    /// The gateway manages and communicates with Edge Elite readers.
    /// </summary>
    public partial class GatewayProperties : PropertiesBase {
        /// <summary>
        /// Reads the devices. The data is stateless, and based on nodes and what's installed.
        ///     Fully adopts data from the NDE_ACR table.
        /// </summary>
        private void ReadAllDeviceInfo() {
            // The list is rebuilt on every call, so earlier device data is discarded.
            _allDevices = new List<EngageDeviceInfo>();
            using (var premisysDataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                // get data from Node table
                var nodes = premisysDataContext.Nodes.Where(s => s.NameSpace_ID == (int) NameSpaceType.Reader1
                                                                 || s.NameSpace_ID == (int) NameSpaceType.Reader2
                                                                 || s.NameSpace_ID == (int) NameSpaceType.Reader3
                                                                 || s.NameSpace_ID == (int) NameSpaceType.Reader4
                                                                 || s.NameSpace_ID == (int) NameSpaceType.Reader5
                                                                 || s.NameSpace_ID == (int) NameSpaceType.Reader6
                                                                 || s.NameSpace_ID == (int) NameSpaceType.Reader7
                                                                 || s.NameSpace_ID == (int) NameSpaceType.Mercury
                                                                 || s.NameSpace_ID == (int) NameSpaceType.ELC12
                                                                 || s.NameSpace_ID == (int) NameSpaceType.ELC8
                                                                 || s.NameSpace_ID == (int) NameSpaceType.ELC4)
                    .Select(s => new {
                        Node_ID = s.Node_ID,
                        s.Name,
                        s.NameSpace_ID
                    }).ToList();

                // get data from ACRStateView table
                var readers
                    = premisysDataContext.AccessControlReaders
                        .Where(s => s.Reader_Cfg_ID == (int) ReaderFormat.Edge)
                        .Select(s => new {
                            s.ACR_ID,
                            s.Reader_Cfg_ID,
                            s.LockIdentifier,
                            s.HardwareName
                        }).ToList();

                // The whole association table is loaded once and then matched in memory for each
                // reader.
                var ndeGatewayAssociations = premisysDataContext.NdeGatewayAssociations.ToList(); // get data table

                // go through each reader and get data, combine with our data from NODE table
                foreach (var ndeAcr in readers) {
                    // get node for the NDE
                    var ndeNode = nodes.FirstOrDefault(s => s.Node_ID == ndeAcr.ACR_ID);
                    // Only the first association per ACR_ID is used; with no association
                    // LinkedGatewayId is -1.
                    var ndeGatewayAso = ndeGatewayAssociations.FirstOrDefault(s => s.ACR_ID == ndeAcr.ACR_ID);
                    _allDevices.Add(new EngageDeviceInfo {
                        AcrId = ndeAcr.ACR_ID,
                        SerialNumber = ndeAcr.LockIdentifier,
                        Name = ndeNode?.Name ?? string.Empty,
                        HardwareName = ndeAcr.HardwareName ?? string.Empty,
                        NamespaceId = ndeNode?.NameSpace_ID ?? -1,
                        LinkedGatewayId = ndeGatewayAso?.Gateway_ID ?? -1
                    });
                }
            }
        }

        /// <summary>
        ///  Removes the items of the grid that are unchecked and do not have a linked state, after sorting by checked.
        /// </summary>
        private void RemoveUncheckedItems() {
            List<DataGridViewRow> rowsToKeep = new List<DataGridViewRow>();
            foreach (var row in _dataGridViewDevices.Rows) {
                // Rows are enumerated as object, so each row and cell is cast by hand.
                var checkedCell = (DataGridViewCheckBoxCell) ((DataGridViewRow) row).Cells[_columnCheckBoxLink.Index];
                var deviceStateCell = ((DataGridViewRow) row).Cells[_columnTextBoxDeviceState.Index];
                // A row is kept if its box is checked or its state reads as linked online; a null
                // checkbox value counts as unchecked.
                if ((checkedCell.Value != null && (bool) checkedCell.Value) ||
                    (deviceStateCell != null && (string) deviceStateCell.Value == LinkedOnlineDoorString))
                    rowsToKeep.Add((DataGridViewRow) row);
            }

            // The kept rows are collected first and the grid is rebuilt afterwards, because the
            // collection being enumerated cannot be changed during the loop.
            _dataGridViewDevices.Rows.Clear();
            _dataGridViewDevices.Rows.AddRange(rowsToKeep.ToArray());
            // Sorting by the checkbox in descending order puts checked rows ahead of unchecked
            // ones.
            SortGridByCheckbox();
        }

        /// <summary>
        /// Sorts the grid by the column checkbox.
        /// </summary>
        private void SortGridByCheckbox() {
            _dataGridViewDevices.Sort(_columnCheckBoxLink, ListSortDirection.Descending);
        }

        /// <summary>
        /// Moved the unchecked but linked items to top, under the last checked item.
        /// </summary>
        private void MovedUncheckedLinkedItemsToTop() {
            var rows = _dataGridViewDevices.Rows;
            // The checkbox values are cast straight to bool, so every row must have a non-null
            // checkbox value here, unlike in RemoveUncheckedItems.
            var rowswithCheckBoxChecked = rows.Cast<DataGridViewRow>()
                .Where(s => (bool) s.Cells[_columnCheckBoxLink.Index].Value)
                .Select(s => s.Index).ToList();
            // startingIndex is the last checked row's index, or -1 when none are checked, so
            // linked rows are inserted just below the checked block or at the top.
            var startingIndex = rowswithCheckBoxChecked.Any() ? rowswithCheckBoxChecked.Max() : -1;
            // The device state value is read with ToString(), so every row must have a non-null
            // state value.
            var rowsUncheckedButLinked = rows.Cast<DataGridViewRow>()
                .Where(s => s.Cells[_columnTextBoxDeviceState.Index].Value.ToString() == LinkedOnlineDoorString &&
                            (bool) s.Cells[_columnCheckBoxLink.Index].Value == false);
            // Each row is removed and reinserted at the same position, so later rows land above
            // earlier ones and the linked group ends up in reverse of its prior order.
            foreach (var rowTorMove in rowsUncheckedButLinked) {
                rows.Remove(rowTorMove);
                rows.Insert(startingIndex > -1 ? startingIndex + 1 : 0, rowTorMove);
            }
        }

        /// <summary>
        /// Request gateway details as inbound Json data from <seealso cref="GatewayInformationCommand"/>
        /// <seealso cref="GatewayDetailsContent"/>
        /// </summary>
        private void RequestGatewayDetailsJson(bool forceRequest=false) {
            // Unless forced, nothing is sent when the gateway is not authenticated and online.
            if (!forceRequest && !IsAuthenticatedAndOnline(false))
                return;

            // The timer is started before the command is sent; the details come back later as
            // inbound Json.
            SetGatewayDetailsJsonTimer(true);
            // Disposing the checked-out service releases it back to the factory once the call
            // returns.
            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService()) {
                service.Value.ExecuteGatewayInformationCommand(_gateway.EndPointAddress);
            }
        }

        /// <summary>
        /// Refreshes the connected state of the Edge Device
        /// </summary>
        private void RefreshConnectedState() {
            using (var service = GatewayManagementServiceClientFactory.One.CheckoutService()) {
                // This only sends the link-list command; the connected states are not returned
                // from this call.
                service.Value.ExecuteEdgeDeviceLinkListCommand(_gateway.EndPointAddress);
            }
        }


    }
}
