/*
 * Listener that receives hardware status events in compressed form and exposes a string ID.
 */
namespace TelmeVan.Access.Eventing.HardwareStatusing
{
    public interface IAccessHardwareStatusEventListener
    {
        void HandleEvent(AccessHardwareStatusCompressedEvent e);
        string ID { get; }
    }
}
