using System;

namespace TelmeVan
{
	/// <summary>
	/// Defines some constant values frequently used in sql scripts.
	/// </summary>
    public static class DataConstants
	{
        /// <summary>
        /// The <c>short</c> value that indicates NULL
        /// </summary>
		public const short NullShort = -1;

        /// <summary>
        /// The <c>int</c> value that indicates NULL
        /// </summary>
        public const int NullInt = -1;

        /// <summary>
        /// The <c>long</c> value that indicates NULL
        /// </summary>
        public const long NullLong = -1;

        /// <summary>
        /// The <c>DateTime</c> value that indicates NULL
        /// </summary>
        public static readonly DateTime NullDateTime = DateTime.MinValue;
	}
}
