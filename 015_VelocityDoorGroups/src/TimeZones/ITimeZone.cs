namespace VelocityDoorGroups.TimeZones
{
    /// <summary>
    /// Fixed numbers let a type be stored and compared as an integer. Renumbering would change
    /// stored or compared values.
    /// </summary>
    public enum TimeZoneType
    {
        //This will aid in speed versus performing UpperCase() on strings when comparing string ID values returned from stored procedures
        STANDARD = 0,
        MASTER = 1,
        GRAND_MASTER = 2
    }

    //Interface for time zone objects
    public interface ITimeZone
    {
        //Properties as instantiated
        int TimeZoneID { get; }
        string Name { get; }
        TimeZoneType TZType { get; }
    }
}
