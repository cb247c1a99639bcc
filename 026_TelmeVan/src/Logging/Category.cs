using System;

namespace TelmeVan.Logging
{
    /// <summary>
    /// Values 0 to 10 are explicit; General is 0, the default.
    /// </summary>
    public enum Category
    {
        General = 0,
        Debug = 1,
        Exception = 2,
        Performance = 3,
        Printing = 4,
        Security = 5,
        Eventing = 6,
        DataAccess = 7,
        DataUpdate = 8,
        HardwareDownload = 9,
        ServerLog = 10,

        // Categories the access UI logs under. The logger writes a category by its name, so
        // each takes a number of its own (the next free ones).
        Info = 11,
        AccessDatabase = 12,
        CONFIGURATION = 13,
        EventGeneration = 14,
        Schedule = 15,
        ManagementAction = 16,
        OPERATION = 17,
        Panel = 18,
        User = 19
    }
}
