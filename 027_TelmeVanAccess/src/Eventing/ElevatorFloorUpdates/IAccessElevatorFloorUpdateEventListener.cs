/*
 * Handler signature and listener contract for elevator floor updates, with the same shape as the
 * other per-category listener files.
 */
namespace TelmeVan.Access.Eventing.ElevatorFloorUpdates
{
    public delegate void AccessElevatorFloorUpdateEventHandler(object sender, AccessElevatorFloorUpdateEventArgs args);

    public interface IAccessElevatorFloorUpdateEventListener
    {
        void HandleEvent(AccessElevatorFloorUpdateEvent e);
        string ID { get; }
    }
}
