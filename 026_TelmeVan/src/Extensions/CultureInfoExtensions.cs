/*
 * Maps a culture to one of two LCIDs: 1034 only when the culture's LCID is exactly 1034, and 1033
 * for every other culture.
 */
using System.Globalization;

namespace TelmeVan.Extensions
{
   public static class CultureInfoExtensions
    {
        public static int AdjustedLCID(this CultureInfo cultureInfo)
        {
            if (cultureInfo.LCID == 1034)
                return 1034;
            return 1033;
        }
    }
}
