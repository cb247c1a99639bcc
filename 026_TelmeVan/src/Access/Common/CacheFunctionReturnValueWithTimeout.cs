using System;
using System.Collections.Generic;

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// Remembers the result of a function for each argument for a fixed time: a Get within that
    /// time after the result was made returns it again, a later Get calls the function anew.
    /// </summary>
    public class CacheFunctionReturnValueWithTimeout<TArgument, TResult>
    {
        private readonly TimeSpan _timeout;
        private readonly Func<TArgument, TResult> _function;
        private readonly Dictionary<TArgument, Tuple<DateTime, TResult>> _results = new Dictionary<TArgument, Tuple<DateTime, TResult>>();
        private readonly object _lock = new object();

        public CacheFunctionReturnValueWithTimeout(TimeSpan cacheTimeout, Func<TArgument, TResult> functionToGetValueWithParameter)
        {
            _timeout = cacheTimeout;
            _function = functionToGetValueWithParameter;
        }

        public TResult Get(TArgument argument)
        {
            lock (_lock)
            {
                Tuple<DateTime, TResult> cached;
                if (_results.TryGetValue(argument, out cached) && DateTime.UtcNow < cached.Item1)
                    return cached.Item2;
                var result = _function(argument);
                _results[argument] = Tuple.Create(DateTime.UtcNow + _timeout, result);
                return result;
            }
        }
    }
}
