namespace VelocityDoorGroups.Readers
{
    //Interface for reader objects
    public interface IReader
    {
        //Properties as instantiated
        int ReaderID { get; }
        string ReaderName { get; }
        int ReaderIndex { get; }
        int ControllerID { get; }
        /// <summary>
        /// Stored as an int, not a bool. Only the number is given here.
        /// </summary>
        int BelongToDoor { get; }
        string Address { get; }
        string DoorName { get; }
    }

}
