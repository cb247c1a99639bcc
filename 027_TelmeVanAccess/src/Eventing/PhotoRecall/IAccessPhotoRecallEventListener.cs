namespace TelmeVan.Access.Eventing.PhotoRecall
{
    /// <summary>
    /// Hub-side listener for photo recall events.
    /// </summary>
    public interface IAccessPhotoRecallEventListener
    {
        /// <summary>
        /// Receives the compressed event.
        /// </summary>
        void HandleEvent(AccessPhotoRecallCompressedEvent e);
        string ID { get; }
    }

    /// <summary>
    /// The member names are not referenced by any code shown here.
    /// </summary>
    public enum PhotoRecallFilterSpecType
    {
        Static,
        Dynamic,
        Both
    }
}
