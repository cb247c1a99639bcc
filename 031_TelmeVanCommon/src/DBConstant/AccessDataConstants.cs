/*
 * Declares -1 constants for the short, int and long types.
 */
namespace TelmeVan.Common.DBConstant
{
    public class AccessDataConstants
    {
        public const short NullShort = -1;
        public const int NullInt = -1;
        public const long NullLong = -1;
        /// <summary>
        /// The private constructor stops code outside the class from creating instances.
        /// </summary>
        private AccessDataConstants()
        {
        }
    }
}
