/*
 * Hands out process-wide ids from one lazily created instance. The counter starts at long.MinValue
 * and is advanced under a lock, so concurrent callers get distinct values until the counter wraps.
 */
using System;

namespace TelmeVan.Access.Common.DownloadStatus
{
    public class ItemIdGenerator
    {
        /// <summary>
        /// The field is volatile and the getter checks it again inside the lock, so only one
        /// instance is ever created when threads race on first use.
        /// </summary>
        private static volatile ItemIdGenerator _instance;
        static object _syncRoot = new Object();

        private long m_nextId = long.MinValue;


        private ItemIdGenerator()
        { }
        public static ItemIdGenerator Instance
        {
            get
            {
                if (_instance == null)
                {
                    lock (_syncRoot)
                    {
                        if (_instance == null)
                            _instance = new ItemIdGenerator();
                    }
                }
                return _instance;
            }
        }

        public long RenerateId()
        {
            long value;

            lock (_syncRoot)
            {
                value = m_nextId;
                m_nextId++;
                // Once the counter reaches MaxValue it goes back to MinValue, so MaxValue itself
                // is never returned and ids repeat after the wrap.
                if (m_nextId == long.MaxValue)
                    m_nextId = long.MinValue;
            }
            return value;
        }
    }
}
