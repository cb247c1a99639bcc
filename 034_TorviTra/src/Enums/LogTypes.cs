/*
 * Three log categories, numbered 0 to 2 in the order Error, Info, Debug.
 */
namespace TorviTra.Enums
{
    public enum LogTypes
    {
        Error,
        Info,
        Debug
    }
}
