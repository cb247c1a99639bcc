/*
 * Converts between a per-day row of booleans and packed long masks of four bits per hour, twelve
 * hours per mask. ExtractBitMask unpacks 48 bits into one row. SetBitMask packs slots 1 to 48 of a
 * row into dayInterval and slots 49 to 96 into nightInterval. Packing is the inverse of extracting
 * with offset 0 for the day mask and 48 for the night mask.
 */
using System;
using System.Linq;

namespace TelmeVan.DataContext
{
    public static class TimePeriod
    {
        /// <summary>
        /// Writes slots offset+1 to offset+48 of row day. The lowest nibble fills the last hour:
        /// for example, bit 0 goes to slot 45+offset, bit 3 to 48+offset, and bits 44 to 47 to
        /// slots 1 to 4+offset. Bits above 47 are ignored.
        /// </summary>
        public static void ExtractBitMask(int day, long interval, int offset, ref bool[][] gridTimePeriodDimensions)
        {
            int bit = 0;
            for(int i = 1; i <= 12; i++) //1 hour ranges 
            {
                bit = System.Convert.ToInt16(interval & 0xf);
                //Extract the 4 bits for each hour
                for(int j = 0; j < 4; j++) 
                {
                    //Check the bit identified with 1 indicates bit set, otherwise not set
                    if((bit & 1) == 1)
                    {
                        //(12 - i + 1) reverses the bit
                        //(3 - j) reverses the 4 bits for each hour 
                        gridTimePeriodDimensions[day][(4 * (12 - i + 1) - (3 - j)) + offset] = true;
                    }
                    else
                    {
                        gridTimePeriodDimensions[day][(4 * (12 - i + 1) - (3 - j)) + offset] = false;
                    }

                    bit >>= 1;
                }
                //Extract another 4 bits for next hour
                interval >>= 4;
            }
        }

        /// <summary>
        /// Slot 0 is skipped. Each group of four slots is ORed into the low nibble, and the value
        /// is then shifted up, so slots 1 to 4 end in bits 44 to 47 and slots 45 to 48 in bits 0 to
        /// 3. The row needs at least 97 entries for nightInterval to be written.
        /// </summary>
        public static void SetBitMask(int day, ref long dayInterval, ref long nightInterval, ref bool[][] gridTimePeriodDimensions)
        {
            int bitcounter = 0;
            long bit = 0;

            for(int i = 1; i < gridTimePeriodDimensions[day].Count(); i++)
            {
                if(gridTimePeriodDimensions[day][i])
                {
                    // Math.Pow(2, bitcounter) is 1, 2, 4 or 8, the slot's position within the
                    // current hour.
                    bit |= System.Convert.ToInt64(Math.Pow(2, bitcounter));
                }

                if(((bitcounter + 1) % 4) == 0)
                {
                    if(i == 48)
                    {
                        dayInterval = bit; bit = 0;
                    }
                    else if(i == 96)
                    {
                        nightInterval = bit; bit = 0;
                    }
                    else bit <<= 4;
                    bitcounter = 0;
                }
                else bitcounter++;
            }
        }
    }
}
