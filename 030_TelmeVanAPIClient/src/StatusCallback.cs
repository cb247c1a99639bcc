/*
 * Forwards each incoming status callback to StatusEvent subscribers, and drops it when none are
 * attached.
 */
using TelmeVan.APIClient.StatusAPI;

namespace TelmeVan.APIClient
{
    public class StatusCallback : IStatusAPICallback
    {
        public event StatusEventHandler StatusEvent;
        public void OnStatusEvent(StatusEventArgs args)
        {
            this.StatusEvent?.Invoke(args);
        }
    }
}
