/*
 * Event handler signature for plugin device state change notifications.
 */
namespace TelmeVan.Access.Eventing.PluginDeviceStateChanged
{
    public delegate void PluginDeviceStateChangedEventHandler(object sender, PluginDeviceStateChangedEventArgs args);
}
