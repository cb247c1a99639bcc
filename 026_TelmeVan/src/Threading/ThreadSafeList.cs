/*
 * Guards a List<T> with one private lock taken by every method and by Count, so threads can add,
 * remove, look up and drain items without interleaving; callers never get the inner list itself.
 */
using System.Collections.Generic;

namespace TelmeVan.Threading
{
    public sealed class ThreadSafeList<T>
    {
        private List<T> m_list = new List<T>();
        private readonly object m_lock = new object(); // lock object during execution

        public ThreadSafeList()
        {
            m_list = new List<T>();
        }

        public ThreadSafeList(IEnumerable<T> collection)
        {
            m_list = new List<T>(collection);
        }

        public void Add(T value)
        {
            lock (m_lock)
            {
                m_list.Add(value);
            }
        }

        public bool TryRemove(T value)
        {
            lock (m_lock)
            {
                return m_list.Remove(value);
            }
        }

        public bool TryGet(int index, out T value)
        {
            lock (m_lock)
            {
                // Only the upper bound is tested; a negative index reaches the List indexer, which
                // throws ArgumentOutOfRangeException.
                if (index < m_list.Count)
                {
                    value = m_list[index];
                    return true;
                }
                value = default(T);
                return false;
            }
        }

        public int Count
        {
            get
            {
                lock (m_lock)
                {
                    return m_list.Count;
                }
            }
        }

        public List<T> CopyWithClean()
        {
            List<T> copy = null;
            // Copying and clearing under one lock means an item another thread adds lands either
            // in this copy or in the emptied list, never lost between the steps.
            lock (m_lock)
            {
                copy = new List<T>(m_list);
                m_list.Clear();
            }
            return copy;
        }

        public bool Contains(T value)
        {
            lock (m_lock)
            {
                return m_list.Contains(value);
            }
        }
    }
}
