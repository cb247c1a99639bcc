/*
 * Contract for watching cached settings between StartWatching and StopWatching, raising
 * CacheInvalidated with a section name.
 */
namespace TelmeVan.Settings.CachingProviders
{
    internal delegate void CacheInvalidatedDelegate(string SectionName);

    internal interface ICachingProvider
    {
        event CacheInvalidatedDelegate CacheInvalidated;

        void StartWatching();

        void StopWatching();
    }
}
