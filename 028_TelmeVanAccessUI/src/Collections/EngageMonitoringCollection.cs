/*
 * Shows the live state of locks and their gateways in a ListView. When a list view is supplied,
 * current states for the locks whose node IDs appear in its rows are fetched once from the gateway
 * management service. A callback is then registered with the monitor's change notification service
 * so that later hardware-state pushes update the same rows. Both paths look up a serial number in
 * the monitor's lock dictionary and match rows whose LinkNode tag has the found Node's node ID and
 * namespace ID. They pass each matching row to SetStatus, which sets the icon, the two status
 * columns and the gateway column.
 */
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ChangeNotification;
using TelmeVan.Access.Common.GatewayManagement;
using TelmeVan.Sydero.Gateway;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Premisys;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Collections
{
    public class EngageMonitoringCollection : AccessBOCollection
    {
        /// <summary>
        /// Source of the serial-number-to-Node lock dictionary, the lock-state text and icon
        /// tables, and the change notification service used below.
        /// </summary>
        private readonly EngageMonitor _monitor = new EngageMonitor();
        /// <summary>
        /// Stays null until GetControlListView is given a list view; every status update writes to
        /// this control's rows.
        /// </summary>
        private ListView _listView;

        public EngageMonitoringCollection(LinkNode linkNode, int maxIndex) : base(linkNode, maxIndex) { }

        public EngageMonitoringCollection(int nodeId, object parent, string maxIndexLookupKey) : base(nodeId, parent, maxIndexLookupKey) { }

        /// <summary>
        /// The one-time fetch runs before the subscription, so rows get current states first and
        /// later pushes overwrite them; a null list view skips both.
        /// </summary>
        public override void GetControlListView(ListView listView)
        {
            _listView = listView;

            if (_listView != null)
            {
                InitializeStatuses();

                _monitor.InitializeChangeNotificationService(new ChangeNotificationServiceCallback(_listView, _monitor.LockDictionary));
            }
        }

        private void InitializeStatuses()
        {
            if (_listView != null)
            {
                // This query and the next are deferred and run only when the serial numbers are
                // turned into an array for the service call.
                var nodeIds = _listView.Items.Cast<ListViewItem>().Select(x => x.Tag).Cast<LinkNode>().Select(x => x.Id);
                // A lock is requested if its Node_ID matches any row; the namespace ID is compared
                // only later, when rows are matched.
                var serialNumbers = _monitor.LockDictionary.Where(x => nodeIds.Contains(x.Value.Node_ID)).Select(x => x.Key);
                using (var service = GatewayManagementServiceClientFactory.One.CheckoutService())
                {
                    var edgeDeviceDictionary = service.Value.GetGatewayEdgeDeviceStates(serialNumbers.ToArray());

                    foreach (var edgeDeviceKvp in edgeDeviceDictionary)
                    {
                        // process just known serial numbers
                        if (_monitor.LockDictionary.ContainsKey(edgeDeviceKvp.Key))
                        {
                            // A null entry for a serial number leaves its rows unchanged.
                            Node node = _monitor.LockDictionary[edgeDeviceKvp.Key];
                            if (node != null)
                            {
                                // find all valid LinkNode listItems
                                foreach (ListViewItem item in _listView.Items)
                                {
                                    // Several rows can share one node ID and namespace; each
                                    // matching row is updated.
                                    if (item.Tag is LinkNode nodeItem && nodeItem.Id == node.Node_ID && nodeItem.NamespaceId == node.NameSpace_ID)
                                    {
                                        // populate item
                                        SetStatus(_listView, item, edgeDeviceKvp.Value, node.NameSpace_ID);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets the item's status according to the aggregate of state triggers.
        /// </summary>
        /// <param name="item"></param>
        /// <param name="stateWrapper">State of the device and its gateway</param>
        private static void SetStatus(ListView listView, ListViewItem item, EdgeDeviceStateWrapper stateWrapper, short nameSpace)
        {
            // Defaults describe an offline lock: this icon, OfflineStatus as primary state and no
            // secondary states; they stay unless the gateway is online, the lock is online and
            // both status parts are present.
            const int iconToShowOffline = 117;

            var imageIndex = iconToShowOffline;
            var primaryState = ResUI.OfflineStatus;
            var states = string.Empty;
            // Collects secondary state texts in a fixed order; the primary state is taken out of
            // it before joining.
            var stateCollection = new List<string>() { };

            // only populate state information if gateway is online
            if (stateWrapper.IsGatewayOnline)
            {
                // only populate hardware state information if lock is online
                if (stateWrapper.IsLockOnline && stateWrapper.DeviceState.SensorStatus != null && stateWrapper.DeviceState.LockStatus != null)
                {
                    if (EngageMonitor.StateTextDictionary.ContainsKey(stateWrapper.DeviceState.LockStatus.CurrentLockState))
                    {
                        stateCollection.Add(EngageMonitor.StateTextDictionary[stateWrapper.DeviceState.LockStatus.CurrentLockState]);
                    }


                    // Each SensorStatus flag appends one resource text when set, except unlocked
                    // and deadbolt-retracted, which are added when their flags are false.
                    if (!stateWrapper.DeviceState.SensorStatus.LockedAsBool)
                    {
                        stateCollection.Add(ResUI.StateUnlocked);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.AlarmPositionAsBool)
                    {
                        stateCollection.Add(ResUI.StateAlarm);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.DoorOpenAsBool)
                    {
                        stateCollection.Add(ResUI.StateDoorOpen);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.LockClutchedAsBool)
                    {
                        stateCollection.Add(ResUI.StateLockClutched);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.IpbActiveAsBool)
                    {
                        stateCollection.Add(ResUI.StateIpbActive);
                    }

                    if (!stateWrapper.DeviceState.SensorStatus.DeadBoltExtendedAsBool)
                    {
                        // The retracted-deadbolt text is added only for locks in namespace 184 or
                        // 186.
                        if (nameSpace == 186 || nameSpace == 184)
                        {
                            stateCollection.Add(ResUI.StateDeadboltRetracted);
                        }
                    }

                    if (stateWrapper.DeviceState.SensorStatus.KeyOverrideActiveAsBool)
                    {
                        stateCollection.Add(ResUI.StateKeyOverride);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.FdrActiveAsBool)
                    {
                        stateCollection.Add(ResUI.StateFdrActive);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.TamperOpenAsBool)
                    {
                        stateCollection.Add(ResUI.StateTamperLidOpen);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.MagTamperDetectedAsBool)
                    {
                        stateCollection.Add(ResUI.StateMagneticTamper);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.RdrTamperDetectedAsBool)
                    {
                        stateCollection.Add(ResUI.StateReaderTamper);
                    }

                    // Battery status is compared to exact lowercase strings, so at most one of the
                    // two battery texts is added.
                    if (stateWrapper.DeviceState.SensorStatus.RtcBatteryStatus == "low")
                    {
                        stateCollection.Add(ResUI.StateLowBattery);
                    }

                    if (stateWrapper.DeviceState.SensorStatus.RtcBatteryStatus == "critical")
                    {
                        stateCollection.Add(ResUI.StateCriticalBattery);
                    }

                    // If the lock state is null, icon and primary state keep their offline
                    // defaults while secondary states are still shown.
                    if (stateWrapper.DeviceState?.LockStatus?.CurrentLockState != null)
                    {
                        // Tamper outranks the lock state: icon 119 is used and the primary text is
                        // lid, then magnetic, then reader tamper, in that precedence.
                        if (stateWrapper.DeviceState.SensorStatus.TamperOpenAsBool || stateWrapper.DeviceState.SensorStatus.MagTamperDetectedAsBool || stateWrapper.DeviceState.SensorStatus.RdrTamperDetectedAsBool)
                        {
                            imageIndex = 119;
                            if (stateWrapper.DeviceState.SensorStatus.TamperOpenAsBool)
                            {
                                primaryState = ResUI.StateTamperLidOpen;
                            }
                            else if (stateWrapper.DeviceState.SensorStatus.MagTamperDetectedAsBool)
                            {
                                primaryState = ResUI.StateMagneticTamper;
                            }
                            else
                            {
                                primaryState = ResUI.StateReaderTamper;
                            }
                        }
                        else if (EngageMonitor.StateIconDictionary.ContainsKey(stateWrapper.DeviceState.LockStatus.CurrentLockState))
                        {
                            // Example: with no tamper and a known lock state, icon and text come
                            // from the tables; with the door-open and unlocked flags set, the list
                            // holds the state text, StateUnlocked and StateDoorOpen, and the
                            // second column ends up as the last two joined by ", ".
                            imageIndex = EngageMonitor.StateIconDictionary[stateWrapper.DeviceState.LockStatus.CurrentLockState];
                            // StateTextDictionary must also hold every key found in
                            // StateIconDictionary, or this indexer throws.
                            primaryState = EngageMonitor.StateTextDictionary[stateWrapper.DeviceState.LockStatus.CurrentLockState];
                        }
                    }

                    // Remove drops only the first equal string, and nothing when the primary state
                    // is still OfflineStatus.
                    stateCollection.Remove(primaryState); // don't duplicate primary state in secondary states collection / column
                    states = string.Join(", ", stateCollection.ToArray());
                }
                else
                {
                    // show icon to show that lock status is unknown
                    imageIndex = 123;
                    // The unknown-state icon is also used when the lock is offline, but only
                    // missing status parts are logged.
                    if (stateWrapper.DeviceState.SensorStatus == null || stateWrapper.DeviceState.LockStatus == null)
                    {
                        AppContext.One.Logger.Log("Could not retrieve lock state because SensorStatus or LockStatus are null");
                    }
                }
            }
            // Reached in every case; with the gateway offline this writes the offline icon,
            // OfflineStatus, an empty second column and offline in the gateway column.
            item.ImageIndex = imageIndex;
            listView.Invalidate(item.Bounds);
            // Sub-items are looked up with these resource strings as keys, so the columns must be
            // named with the same strings.
            item.SubItems[TelmeVan.Access.Common.ResUI.Status_1].Text = primaryState;
            item.SubItems[TelmeVan.Access.Common.ResUI.Status_2].Text = states;
            item.SubItems[ResUI.Gateway].Text = stateWrapper.IsGatewayOnline ? ResUI.OnlineStatus : ResUI.OfflineStatus;
        }


        /// <summary>
        /// Bridges change notifications to the list view, holding the list view and lock dictionary
        /// the collection passed in.
        /// </summary>
        private class ChangeNotificationServiceCallback : IChangeNotificationServiceCallback
        {
            private readonly System.Windows.Forms.ListView _listView;
            private readonly Dictionary<string, Node> _lockDictionary;
            public ChangeNotificationServiceCallback(System.Windows.Forms.ListView listView, Dictionary<string, Node> lockDictionary)
            {
                _listView = listView;
                _lockDictionary = lockDictionary;
            }

            public void SendUpdateCallBack(ChangeNotificationType changeType, string details)
            {
                // Other notification types are ignored.
                if (changeType == ChangeNotificationType.HardwareStateUpdate)
                {
                    UpdateHardwareStatus(details);
                }
            }

            private void UpdateHardwareStatus(string details)
            {
                if (_listView != null)
                {
                    // The details text is JSON for an EdgeDeviceStateWrapper whose SerialNumber
                    // selects the lock; rows are then matched the same way as in the one-time
                    // fetch.
                    EdgeDeviceStateWrapper updatedStateWrapper = JsonConvert.DeserializeObject<EdgeDeviceStateWrapper>(details);

                    if (_lockDictionary.ContainsKey(updatedStateWrapper.SerialNumber))
                    {
                        Node node = _lockDictionary[updatedStateWrapper.SerialNumber];
                        if (node != null)
                        {
                            // find all valid LinkNode listItems
                            foreach (ListViewItem item in _listView.Items)
                            {
                                if (item.Tag is LinkNode nodeItem && nodeItem.Id == node.Node_ID && nodeItem.NamespaceId == node.NameSpace_ID)
                                {
                                    // populate item
                                    SetStatus(_listView, item, updatedStateWrapper, node.NameSpace_ID);
                                }
                            }
                        }
                    }
                }
            }
        }

    }
}
