/*
 * Declares PrecisionAccessLevel, a class with only an empty public constructor and no state.
 */
using TelmeVan.BusinessObject.Common;

namespace TelmeVan.AccessUI.Objects
{
    public class PrecisionAccessLevel
    {
        public PrecisionAccessLevel()
        {
        }
    }
}
