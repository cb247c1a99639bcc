/*
 * Finds the lowest value in an inclusive range missing from a list of used values, with short, int
 * and long overloads sharing one linear scan.
 */
using System.Collections.Generic;

namespace TelmeVan.Utilities
{
    public static class Sequence
    {
        /// <summary>
        /// Example: range 1 to 5 with used values 1, 2 and 4 returns true and 3. When every value
        /// is used, or minValue exceeds maxValue, it returns false with gapValue 0. Each candidate
        /// costs a List.Contains scan.
        /// </summary>
        public static bool FindGap(short minValue, short maxValue, List<short> usedValues,
            out short gapValue)
        {
            var found = false;
            gapValue = 0;
            for (var i = minValue; i <= maxValue; i++)
            {
                if (!usedValues.Contains(i))
                {
                    gapValue = i;
                    found = true;
                    break;
                }
            }
            return found;
        }

        public static bool FindGap(int minValue, int maxValue, List<int> usedValues,
            out int gapValue)
        {
            var found = false;
            gapValue = 0;
            for (var i = minValue; i <= maxValue; i++)
            {
                if (!usedValues.Contains(i))
                {
                    gapValue = i;
                    found = true;
                    break;
                }
            }
            return found;
        }

        public static bool FindGap(long minValue, long maxValue, List<long> usedValues,
            out long gapValue)
        {
            var found = false;
            gapValue = 0;
            for (long i = minValue; i <= maxValue; i++)
            {
                if (!usedValues.Contains(i))
                {
                    gapValue = i;
                    found = true;
                    break;
                }
            }
            return found;
        }
    }
}
