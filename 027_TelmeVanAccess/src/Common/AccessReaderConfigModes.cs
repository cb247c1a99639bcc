namespace TelmeVan.Access.Common;

public enum AccessReaderConfigModes : short
{
    /// <summary>
    /// Values 6 to 9 are left out, so Ralvaria modes begin at 10.
    /// </summary>
    Single = 0,
    Master = 1,
    Slave = 2,
    Turnstile = 3,
    Elevator1 = 4,
    Elevator2 = 5,
    RalvariaMusterVerification = 10,
    RalvariaEntry = 11,
    RalvariaExit = 12,
    Engage = 13,
    // The names the ACR configuration builder uses for the two elevator modes.
    AccessReaderConfigModeSGL = Elevator1,
    AccessReaderConfigModeDualLatch = Elevator2
}
