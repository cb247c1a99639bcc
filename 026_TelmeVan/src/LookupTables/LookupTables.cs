namespace TelmeVan.LookupTables
{
    using System;
    using System.Threading;

    using TelmeVan.Extensions;

    /// <summary>
    /// An abstraction on top of various lookup tables in the system.
    /// </summary>
    public static partial class LookupTable
    {
        /// <summary>
        /// Stores a cache of information that depends on the culture ID.
        /// </summary>
        /// <typeparam name="T">The data type of the objects.</typeparam>
        private class CultureCache<T>
        {
            /// <summary>
            /// The creator function that is responsible for actually readying data given the culture ID.
            /// </summary>
            private readonly Func<T[]> _creator;

            /// <summary>
            /// The current culture ID cached.
            /// </summary>
            private int _cultureId;

            /// <summary>
            /// The actual objects cached for this culture.
            /// </summary>
            private T[] _cached;

            /// <summary>
            /// Guards the culture ID and the cached objects so they are read and replaced together.
            /// </summary>
            private readonly object _sync = new object();

            /// <summary>
            /// Initializes a new instance of the <see cref="CultureCache{T}"/> class.
            /// </summary>
            public CultureCache(Func<T[]> creator)
            {
                this._creator = creator;
            }

            /// <summary>
            /// Gets the details for the application's current UI culture.
            /// </summary>
            /// <returns>An array of culture-appropriate objects.</returns>
            public T[] Get()
            {
                // Rebuilds only when the adjusted LCID of the current UI culture differs from the
                // cached one. _cultureId starts at zero, so the first call builds for any culture
                // whose adjusted ID is non-zero.
                lock (this._sync)
                {
                    var cultureId = Thread.CurrentThread.CurrentUICulture.AdjustedLCID();
                    if (this._cultureId != cultureId)
                    {
                        // The creator takes no culture argument. It must read the current UI culture
                        // itself for its result to match the ID stored below.
                        var cached = this._creator();
                        this._cached = cached;
                        this._cultureId = cultureId;
                    }

                    return this._cached;
                }
            }
        }
    }
}
