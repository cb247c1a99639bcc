/*
 * Immutable event data for a change in a monitored plug-in device's state: the constructor sets
 * all four get-only properties, so a handler sees the device's namespace, its configuration and
 * both states.
 */
using System;
using System.Xml.Linq;
using TelmeVan.PluginManager.Enumerations;

namespace TelmeVan.PluginManager.Objects
{
    /// <summary>The state of a monitored plug-in device changed.</summary>
    public class MonitoredDeviceStateChangedEventArgs : EventArgs
    {
        public MonitoredDeviceStateChangedEventArgs(short namespaceId, XDocument configuration, PluginDeviceStates oldState, PluginDeviceStates newState)
        {
            NamespaceId = namespaceId;
            // The document is held by reference, not copied.
            Configuration = configuration;
            OldState = oldState;
            NewState = newState;
        }

        public short NamespaceId { get; }
        public XDocument Configuration { get; }
        public PluginDeviceStates OldState { get; }
        public PluginDeviceStates NewState { get; }
    }
}
