/*
 * Listener receiving compressed plugin client events, identified by a string ID.
 */
namespace TelmeVan.Access.Eventing.Plugin
{
    public interface IAccessPluginClientEventListener
    {
        void HandleEvent(AccessPluginClientCompressedEvent e);
        string ID { get; }
    }
}
