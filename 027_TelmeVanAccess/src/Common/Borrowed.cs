/*
 * Wraps a value with an action that Dispose runs on it, so a using block hands the value back to
 * its owner when the block ends.
 */
namespace TelmeVan.Access.Common
{
    using System;

    public sealed class Borrowed<T> : IDisposable
    {
        private readonly T _value;
        private readonly Action<T> _returnAction;
        public Borrowed(T value, Action<T> returnAction)
        {
            this._value = value;
            this._returnAction = returnAction;
        }

        public T Value { get { return _value; } }

        public void Dispose()
        {
            this._returnAction.Invoke(this._value);
        }
    }
}
