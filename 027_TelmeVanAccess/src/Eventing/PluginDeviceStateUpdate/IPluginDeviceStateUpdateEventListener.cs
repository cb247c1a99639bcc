/*
 * Listener contract for compressed plugin device state updates, and the kinds of update.
 */
namespace TelmeVan.Access.Eventing.PluginDeviceStateUpdate
{
    public interface IPluginDeviceStateUpdateEventListener
    {
        void HandleEvent(PluginDeviceStateUpdateCompressedEvent e);
        string ID { get; }
    }

    /// <summary>
    /// Added, Deleted and AccessPermission reuse values 1 to 3, so each equals its pair and
    /// Enum.ToString on those values may return either name.
    /// </summary>
    public enum PluginDeviceStateUpdateAction
    {
        PluginDeviceAdded = 1,
        PluginDeviceRemoved = 2,
        PluginDeviceViewAccessRightChanged = 3,
        Unknown = 4,

        // The names the access UI uses for the actions above.
        Added = PluginDeviceAdded,
        Deleted = PluginDeviceRemoved,
        AccessPermission = PluginDeviceViewAccessRightChanged
    }
}
