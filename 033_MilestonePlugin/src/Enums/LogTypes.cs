/*
 * Log severity levels, implicitly numbered Error 0, Info 1, Debug 2.
 */
namespace MilestonePlugin.Enums
{
    public enum LogTypes
    {
        Error,
        Info,
        Debug
    }
}
