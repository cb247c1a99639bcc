/*
 * Wraps a List behind one private lock object so that adding, removing, searching and copying from
 * several threads run one at a time. ToArray returns a separate array that callers can iterate
 * without holding the lock.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace TelmeVan.AccessUI.Objects
{
    public class SomeKindOfThreadSafeList<T>
    {
        private readonly object _lock = new object();
        private readonly List<T> _list = new List<T>();

        public int Count { get { return _list.Count; } }
        public void Add(T i) { lock (_lock) { _list.Add(i); } }
        public void RemoveAll(Predicate<T> match) { lock (_lock) { _list.RemoveAll(match); } }
        public T First() { lock (_lock) { return _list.First(); } }
        public T FirstOrDefault(Func<T, bool> predicate) { lock (_lock) { return _list.FirstOrDefault(predicate); } }
        public T[] ToArray() { lock (_lock) { return _list.ToArray(); } }
    }
}
