namespace VelocityDoorGroups.Readers
{
    //Interface for reader group objects
    public interface IReaderGroup
    {
        //Properties as instantiated
        int ID { get; }
        /// <summary>
        /// Held as a string rather than System.Guid.
        /// </summary>
        string GUID { get; }
        string Name { get; }
        bool Tag { get; }
        bool Alert { get; }
    }
}
