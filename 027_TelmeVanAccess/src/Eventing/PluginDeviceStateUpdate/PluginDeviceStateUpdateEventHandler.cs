/*
 * Event handler signature for plugin device state update notifications.
 */
namespace TelmeVan.Access.Eventing.PluginDeviceStateUpdate
{
    public delegate void PluginDeviceStateUpdateEventHandler(object sender, PluginDeviceStateUpdateEventArgs args);
}
