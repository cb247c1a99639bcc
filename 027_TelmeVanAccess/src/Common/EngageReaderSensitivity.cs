namespace TelmeVan.Access.Common;

public enum EngageReaderSensitivity
{
    /// <summary>
    /// No values are given, so these are 0, 1 and 2 in the order listed.
    /// </summary>
    Normal,
    High,
    Max,

    // The lowest setting the lock dialog offers: the next free number.
    Low
}
