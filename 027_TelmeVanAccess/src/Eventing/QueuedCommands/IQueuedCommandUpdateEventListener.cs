namespace TelmeVan.Access.Eventing.QueuedCommands
{
    /// <summary>
    /// Hub-side listener for changes to the outbound command queue.
    /// </summary>
    public interface IQueuedCommandUpdateEventListener
    {
        /// <summary>
        /// Receives the compressed form of the event.
        /// </summary>
        void HandleEvent(QueuedCommandUpdateCompressedEvent e);
        string ID { get; }
    }

    /// <summary>
    /// Explicit values start at 1, so the zero default is not a valid action. The numbers may be
    /// persisted or sent, so keep them fixed.
    /// </summary>
    public enum QueueAction
    {
        AddQueuedItem = 1,
        RemoveQueuedItem = 2,
        DownloadController = 3,
        Unknown = 4,

        // The names the access UI's status bar uses for the actions above.
        Queued = AddQueuedItem,
        Dequeued = RemoveQueuedItem,
        Purged = DownloadController,

        // A stored command shown again after a restart: it has no number above and takes the next
        // free one.
        Retry = 5
    }
}
