/*
 * Defines card data format bit constants as shorts, plus extension methods that test, set and
 * clear bits on CardFlags values using 16-bit bitwise arithmetic.
 */
using System;

namespace TelmeVan.Access.Common
{
    public class CardDataFormatFlags 
    {
        public const short WiegandPulses = 0x1;
        public const short TrimZeroBits = 0x2;
        public const short NibbleArray = 0x4;
        public const short BiDirectionalMagDecode = 0x8;
        public const short AllowNorthernMagDecode = 0x10;
        public const short Casi1WireF2F = 0x20;
    }

	public static class CardFlagsExtender
	{
		public static Boolean HasFlag(this CardFlags flags, CardFlags aFlag)
		{
			// True only when every bit of aFlag is set: flags 0x3 with aFlag 0x2 gives true, and
			// aFlag 0x0 always gives true.
			return (flags & aFlag) == aFlag;
		}

		public static CardFlags SetFlag( this CardFlags flags, CardFlags aFlag)
		{
			int val = (short)flags | (short)aFlag;

			flags = (CardFlags)val;

			return (CardFlags)val;
		}

		public static CardFlags RemoveFlag(this CardFlags flags, CardFlags aFlag)
		{
			int val = (short)flags & ~(short)aFlag;

			flags = (CardFlags)val;

			return (CardFlags)val;
		}
	}
}
