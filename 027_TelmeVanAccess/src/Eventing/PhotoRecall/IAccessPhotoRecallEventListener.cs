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
        Both,

        // The names the photo recall window uses: a saved configuration is keyed by its id, a
        // passing one by a new Guid.
        ById = Static,
        ByGuid = Dynamic
    }
}
