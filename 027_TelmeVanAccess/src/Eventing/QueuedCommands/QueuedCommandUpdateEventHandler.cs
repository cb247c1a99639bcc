/*
 * Event handler signature for queued command update notifications.
 */
namespace TelmeVan.Access.Eventing.QueuedCommands
{
    public delegate void QueuedCommandUpdateEventHandler(object sender, QueuedCommandUpdateEventArgs args);
}
