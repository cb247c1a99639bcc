/*
 * Turns file-system events on one configuration file into CacheInvalidated events that carry the
 * section name. StartWatching creates a single watcher on the file's folder, filtered to its file
 * name. StopWatching disposes that watcher and clears the field, so a later StartWatching can
 * create a new one.
 */
using System.IO;

namespace TelmeVan.Settings.CachingProviders
{
    /// <summary>
    /// Watches the XML file of a configuration section and reports the section's cached values
    /// stale when the file changes.
    /// </summary>
    internal class XmlCachingProvider : ICachingProvider
    {
        private readonly string _fileName;
        private readonly string _sectionName;
        private FileSystemWatcher _watcher;

        public XmlCachingProvider(string fileName, string sectionName)
        {
            _fileName = fileName;
            _sectionName = sectionName;
        }

        public event CacheInvalidatedDelegate CacheInvalidated;

        /// <summary>Does nothing when the file's folder does not exist.</summary>
        public void StartWatching()
        {
            string folder = Path.GetDirectoryName(Path.GetFullPath(_fileName));
            // The null check makes repeated calls harmless. A missing folder leaves _watcher null,
            // so StartWatching can be tried again later.
            if (_watcher != null || !Directory.Exists(folder))
                return;
            _watcher = new FileSystemWatcher(folder, Path.GetFileName(_fileName));
            _watcher.Changed += (sender, e) => OnCacheInvalidated();
            _watcher.Created += (sender, e) => OnCacheInvalidated();
            _watcher.Deleted += (sender, e) => OnCacheInvalidated();
            // Events flow only once this is set, and they arrive on a thread-pool thread, not on
            // the caller's thread.
            _watcher.EnableRaisingEvents = true;
        }

        public void StopWatching()
        {
            if (_watcher == null)
                return;
            _watcher.Dispose();
            _watcher = null;
        }

        private void OnCacheInvalidated()
        {
            // The delegate is copied first so that a handler removed on another thread between the
            // check and the call cannot cause a null call.
            var handler = CacheInvalidated;
            if (handler != null)
                handler(_sectionName);
        }
    }
}
