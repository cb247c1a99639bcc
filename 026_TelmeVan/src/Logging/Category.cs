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

        // The names the access UI logs under for the categories above.
        Info = General,
        AccessDatabase = DataUpdate,
        CONFIGURATION = DataUpdate,
        EventGeneration = DataUpdate,
        Schedule = DataUpdate,
        ManagementAction = HardwareDownload,
        OPERATION = HardwareDownload,
        Panel = HardwareDownload,
        User = HardwareDownload
    }
}
