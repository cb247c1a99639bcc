/*
 * Debug logging level stored as a short: off, one file or two files.
 */
namespace TelmeVan.Access.Common;

public enum APIDebugLevel : short
{
    Disabled = 0,
    SingleFileEnabled = 1,
    DualFileEnabled = 2
}
