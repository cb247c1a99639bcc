/*
 * Null checks on any value: ThrowIfNull returns the value when it is not null, otherwise logs the
 * message and throws ArgumentNullException.
 */
using System;

namespace TelmeVan.Extensions
{
    public static class ObjectExtensions
    { 
        public static bool IsNull(this object value)
        {
            return value == null;
        }

        public static T ThrowIfNull<T>(this T value, string errorMessage) 
        {
            // For a non-nullable value type the boxed value is never null, so it is always
            // returned.
            if (!(value.IsNull()))
                return value;

            AppContext.One.Logger.Log(errorMessage);

            throw new ArgumentNullException(errorMessage);
        }
    }
}
