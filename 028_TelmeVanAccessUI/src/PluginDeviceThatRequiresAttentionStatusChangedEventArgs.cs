/*
 * Carries the previous and new PluginDeviceStates of a device that needs attention to event
 * handlers; both values are set once in the constructor and are read-only outside it.
 */
using System;
using TelmeVan.PluginManager.Enumerations;

namespace TelmeVan.AccessUI
{
    public class PluginDeviceThatRequiresAttentionStatusChangedEventArgs : EventArgs
    {
        public PluginDeviceStates OldState { get; private set; }
        public PluginDeviceStates NewState { get; private set; }

        public PluginDeviceThatRequiresAttentionStatusChangedEventArgs(PluginDeviceStates oldState, PluginDeviceStates newState)
        {
            this.OldState = oldState;
            this.NewState = newState;
        }
    }
}
