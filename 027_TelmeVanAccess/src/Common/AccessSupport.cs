using System;
using System.Collections.Generic;
using System.Security.Principal;
using System.Threading;

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// Remembers the result of a function for a fixed time: a Get within that time after the
    /// result was made returns it again, a later Get calls the function anew.
    /// </summary>
    public class CacheFunctionReturnValueWithTimeout<TResult>
    {
        private readonly CacheFunctionReturnValueWithTimeout<bool, TResult> _cache;

        public CacheFunctionReturnValueWithTimeout(TimeSpan cacheTimeout, Func<TResult> functionToGetValue)
        {
            _cache = new CacheFunctionReturnValueWithTimeout<bool, TResult>(cacheTimeout, _ => functionToGetValue());
        }

        public TResult Get()
        {
            return _cache.Get(true);
        }
    }
}

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>The memory block that a memory read reply (MercSCPReplyMemRead) holds.</summary>
    public enum MemoryBlockType : short
    {
    }
}

namespace TelmeVan.Collections
{
    /// <summary>
    /// Hands the items added to it, in order, to a handler on a background thread of its own; an
    /// exception of the handler goes to the error handler and the next item is taken.
    /// </summary>
    public class WorkerThreadWithQueue<T>
    {
        private readonly Queue<T> _queue = new Queue<T>();
        private readonly Action<T> _handler;
        private readonly Action<Exception> _errorHandler;

        public WorkerThreadWithQueue(string name, Action<T> handler, Action<Exception> errorHandler)
        {
            _handler = handler;
            _errorHandler = errorHandler;
            new Thread(Run) { Name = name, IsBackground = true }.Start();
        }

        public void Add(T item)
        {
            lock (_queue)
            {
                _queue.Enqueue(item);
                Monitor.Pulse(_queue);
            }
        }

        private void Run()
        {
            while (true)
            {
                T item;
                lock (_queue)
                {
                    while (_queue.Count == 0)
                        Monitor.Wait(_queue);
                    item = _queue.Dequeue();
                }
                try
                {
                    _handler(item);
                }
                catch (Exception ex)
                {
                    _errorHandler(ex);
                }
            }
        }
    }
}

namespace TelmeVan.Common.Security
{
    /// <summary>The identity of the user logged in to the program: the thread principal carries it.</summary>
    [Serializable]
    public class IDIdentity : GenericIdentity
    {
        /// <summary>A logged-in user as the login and re-authentication dialogs make it.</summary>
        public IDIdentity(string name, Guid userId, bool isAuthenticated, string authenticationType,
            DateTime expires, DateTime activation, int screenDesignId)
            : base(name, authenticationType)
        {
            UserId = userId;
            _isAuthenticated = isAuthenticated;
            Expires = expires;
            Activation = activation;
            ScreenDesignId = screenDesignId;
        }

        private readonly bool _isAuthenticated;

        public Guid UserId { get; private set; }

        public override bool IsAuthenticated => _isAuthenticated;

        /// <summary>DateTime.MinValue when the account has no expiry.</summary>
        public DateTime Expires { get; private set; }

        /// <summary>DateTime.MinValue when the account has no activation date.</summary>
        public DateTime Activation { get; private set; }

        /// <summary>int.MinValue when the user has no screen design.</summary>
        public int ScreenDesignId { get; private set; }
    }
}

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// The access layer's string table under the name its files use: inside TelmeVan.Access.Common
    /// the name Resources would otherwise be the namespace TelmeVan.Resources.
    /// </summary>
    internal class Resources : Properties.Resources
    {
    }
}

namespace TelmeVan.Extensions
{
    public static class ArrayExtensions
    {
        /// <summary>True when both arrays are null, or have the same elements in the same order.</summary>
        public static bool ElementsEqual<T>(this T[] first, T[] second)
        {
            if (first == null || second == null)
                return first == second;
            return System.Linq.Enumerable.SequenceEqual(first, second);
        }
    }
}
