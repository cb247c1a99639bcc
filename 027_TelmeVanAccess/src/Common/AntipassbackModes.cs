/*
 * Antipassback mode codes 0 to 5, stored as short.
 */
namespace TelmeVan.Access.Common;

public enum AntipassbackModes : short
{
    None = 0,
    SoftArea = 1,
    HardArea = 2,
    LastValidTime = 3,
    ReaderTime = 4,
    AreaTime = 5
}
