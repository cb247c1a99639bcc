using System;

namespace TelmeVan.Cache {
    /// <summary>
    /// Provides a basic cache wrapper around a piece of data
    /// </summary>
    /// <typeparam name="T">The type of data this instance will provide</typeparam>
    public class CachedDataWithFixedTimeout<T> {
        private readonly TimeSpan _timeout;
        private T _lastData;
        private readonly Func<T> _getDataAction;
        /// <summary>
        /// MinValue guarantees the first call loads the data.
        /// </summary>
        private DateTime _nextDataTime = DateTime.MinValue;
        private readonly object _syncLock = new object();

        /// <summary>
        /// Instantiate a new cached item using a supplied function
        /// </summary>
        /// <param name="timeoutSeconds">The amount of seconds that the value will remain fresh</param>
        /// <param name="func">The function that will return a <typeparamref name="T" /> data item</param>
        public CachedDataWithFixedTimeout(int timeoutSeconds, Func<T> func) : this(TimeSpan.FromSeconds(timeoutSeconds), func) {
        }

        private CachedDataWithFixedTimeout(TimeSpan timeout, Func<T> func) {
            _timeout = timeout;
            _getDataAction = func;
        }

        private T GetData() {
            return DoActionIfCacheIsDirty(() => {
                // The expiry moves once the fetch has finished. With 30 seconds, a load finishing at
                // time t is served until t+30. If the fetch throws, the previous value (default of T before
                // any success) is returned until then.
                try {
                    _lastData = _getDataAction.Invoke();
                } finally {
                    _nextDataTime = DateTime.Now + _timeout;
                }
            });
        }

        /// <summary>
        /// Gets the data. Blocks the current thread until the data is available for the first time
        /// </summary>
        /// <returns></returns>
        public T GetDataThreadBlock() {
            return DoActionIfCacheIsDirty(() => {
                // Every load goes through this lock, so only one fetch runs at a time.
                lock (_syncLock) {
                    GetData();
                }
            });
        }

        private T DoActionIfCacheIsDirty(Action action) {
            // Strictly later, so at the exact expiry instant the cached value is still returned.
            if (DateTime.Now > _nextDataTime) {
                action();
            }

            return _lastData;
        }
    }
}
