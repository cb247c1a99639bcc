/*
 * Listener contract for SQL connection updates, whose event type lives in the SQLConnectionUpdates
 * namespace.
 */
namespace TelmeVan.Access.Eventing.ElevatorFloorUpdates
{
    public interface IAccessSQLConnectionUpdateEventListener
    {
        void HandleEvent(SQLConnectionUpdates.AccessSQLConnectionUpdateEvent e);
        string ID {get; }
    }
}
