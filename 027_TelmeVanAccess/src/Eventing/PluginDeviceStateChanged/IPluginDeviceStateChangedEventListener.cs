/*
 * Listener receiving compressed plugin device state change events, identified by a string ID.
 */
namespace TelmeVan.Access.Eventing.PluginDeviceStateChanged
{
    public interface IPluginDeviceStateChangedEventListener
    {
        void HandleEvent(PluginDeviceStateChangedCompressedEvent e);
        string ID { get; }
    }
}
