using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Xml.Linq;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.PluginDeviceStateChanged;
using TelmeVan.Access.Eventing.PluginDeviceStateUpdate;
using TelmeVan.PluginManager.Enumerations;
using TelmeVan.PluginManager.Objects;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The plug-in devices that require attention (the monitored devices that went offline), kept
    /// from the state changes that the plug-in manager reports for its monitored devices. The
    /// server's device state events are handed on to the plug-in manager; device additions,
    /// removals and permission changes are sent to the other clients through the event service.
    /// </summary>
    public class PluginDeviceStateManager
    {
        private static readonly Lazy<PluginDeviceStateManager> _instance =
            new Lazy<PluginDeviceStateManager>(() => new PluginDeviceStateManager());

        private readonly object _lock = new object();
        private AccessEventClient _eventClient;

        public static PluginDeviceStateManager Instance => _instance.Value;

        public List<PluginDevice> PluginDevicesThatRequireAttention { get; } = new List<PluginDevice>();

        public event EventHandler<PluginDeviceThatRequiresAttentionStatusChangedEventArgs> PluginDeviceThatRequiresAttentionStatusChanged;

        private PluginDeviceStateManager()
        {
            PluginManager.PluginManager.Instance.DeviceStateChanged += PluginManager_DeviceStateChanged;
            try
            {
                EventClient.PluginDeviceStateChangedEventReceived += EventClient_PluginDeviceStateChangedEventReceived;
                EventClient.SubscribeToPluginDeviceStateChangedEvents();
            }
            catch (Exception ex)
            {
                Trace.WriteLine("Plugin device state events are not received: " + ex.Message);
            }
        }

        private AccessEventClient EventClient
        {
            get
            {
                lock (_lock)
                {
                    if (_eventClient == null)
                        _eventClient = new AccessEventClient();
                    if (_eventClient.IsConnectRequired)
                        _eventClient.Connect(false);
                    return _eventClient;
                }
            }
        }

        /// <summary>Tells the other clients that a plug-in device was added, deleted or had its permissions changed.</summary>
        public void NotifyAllClientsAboutPluginDeviceStateUpdate(PluginDeviceStateUpdateEvent stateUpdateEvent)
        {
            try
            {
                EventClient.NotifyPluginDeviceStateUpdateEvent(stateUpdateEvent);
            }
            catch (Exception ex)
            {
                Trace.WriteLine("The plugin device state update was not sent: " + ex.Message);
            }
        }

        private void EventClient_PluginDeviceStateChangedEventReceived(object sender, PluginDeviceStateChangedEventArgs args)
        {
            PluginDeviceStateChangedEvent stateEvent = args.Event;
            PluginManager.PluginManager.Instance.UpdateDeviceState(stateEvent.NamespaceId,
                XDocument.Parse(stateEvent.DeviceConfiguration), (PluginDeviceStates)stateEvent.State);
        }

        /// <summary>An offline device joins the list, one that is back online leaves it.</summary>
        private void PluginManager_DeviceStateChanged(object sender, MonitoredDeviceStateChangedEventArgs e)
        {
            string configuration = e.Configuration.ToString();
            bool changed;
            lock (PluginDevicesThatRequireAttention)
            {
                PluginDevice device = PluginDevicesThatRequireAttention.FirstOrDefault(d =>
                    d.NameSpace_ID == e.NamespaceId && d.Configuration == configuration);
                if (e.NewState == PluginDeviceStates.Offline)
                {
                    changed = device == null;
                    if (changed)
                        PluginDevicesThatRequireAttention.Add(CreatePluginDevice(e.NamespaceId, e.Configuration));
                }
                else
                {
                    changed = device != null && PluginDevicesThatRequireAttention.Remove(device);
                }
            }
            if (changed)
                PluginDeviceThatRequiresAttentionStatusChanged?.Invoke(this,
                    new PluginDeviceThatRequiresAttentionStatusChangedEventArgs(e.OldState, e.NewState));
        }

        /// <summary>The device as the list shows it: its plug-in, its namespace's name and the name in its configuration.</summary>
        private static PluginDevice CreatePluginDevice(short namespaceId, XDocument configuration)
        {
            PluginNamespace ns = PluginManager.PluginManager.Instance.GetNamespace(namespaceId);
            string name = (string)configuration.Root?.Attribute("name") ?? (string)configuration.Root?.Element("name")
                          ?? (string)configuration.Root?.Element("Name") ?? ns?.Name;
            return new PluginDevice(ns?.Plugin.Name, ns?.Name, name, 0, namespaceId, ns?.UiID, configuration.ToString());
        }
    }
}
