/*
 * The publisher reference that IListener stores through SetPublisher, addressed by listener name.
 */
namespace Solrovia.Gms.EventDispatching
{
    public interface IEventsPublisher
    {
        void UpdateFilters(string listenerName);
    }
}
