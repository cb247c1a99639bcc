/*
 * Throws ArgumentNullException naming the argument when a checked value is null, else does
 * nothing.
 */
namespace TorviTra.Helpers
{
    using System;

    public static class Guard
    {
        public static void ArgumentIsNotNull(object value, string argument)
        {
            if (value == null)
            {
                throw new ArgumentNullException(argument);
            }
        }
    }
}
