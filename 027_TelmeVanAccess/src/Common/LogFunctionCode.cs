/*
 * Logging filter codes 0 to 2, stored as short.
 */
namespace TelmeVan.Access.Common;

public enum LogFunctionCode : short
{
    LogAllChanges = 0,
    DoNotLogIfMasked = 1,
    DoNotLogIfMaskedAndNoFaultToFault = 2
}
