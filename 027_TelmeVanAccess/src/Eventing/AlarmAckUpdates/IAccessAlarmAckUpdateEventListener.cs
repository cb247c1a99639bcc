/*
 * Handler signature and listener contract for alarm acknowledgement updates; a listener exposes a
 * string ID beside HandleEvent.
 */
namespace TelmeVan.Access.Eventing.AlarmAckUpdates
{
    public delegate void AccessAlarmAckUpdateEventHandler(object sender, AccessAlarmAckUpdateEventArgs args);

    public interface IAccessAlarmAckUpdateEventListener
    {
        void HandleEvent(AccessAlarmAckUpdateEvent e);
        string ID { get; }
    }
}
