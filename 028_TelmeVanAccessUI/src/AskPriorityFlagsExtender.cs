/*
 * Adds a HasFlag extension that is true when every bit of aFlag is set in flags.
 */
namespace TelmeVan.AccessUI
{
    public static class AskPriorityFlagsExtender
    {
        public static bool HasFlag(this AskPriorityFlags flags, AskPriorityFlags aFlag)
        {
            // An aFlag of zero gives a zero mask, so the result is true.
            return (flags & aFlag) == aFlag;
        }
    }
}
