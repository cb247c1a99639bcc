using System;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// An exception thrown by the access control system 
    /// that is meant to be displayed directly to 
    /// users. Be sure these are provided with loclizable text
    /// strings.
    /// </summary>
    [Serializable]
    public class AccessException
        : TelmeVan.TelmeVanException
    {
        #region Ctors

        /// <summary>
        /// Initializes an <see cref="AccessException"/> instance
        /// using the default, generic message.
        /// </summary>
        public AccessException()
            :
            base("Access Error")
            { }

        /// <summary>
        /// Initializes an <see cref="AccessException"/> instance
        /// using a custom message.
        /// </summary>
        /// <param name="message">A user-friendly string describing
        /// the actual error.</param>
        public AccessException(string message)
            :
            base(message)
            { }

        /// <summary>
        /// Initializes an <see cref="AccessException"/> instance
        /// using a formattable custom message.
        /// </summary>
        /// <param name="format">A format string, of which the result will 
        /// be a user-friendly string describing the actual error.</param>
        /// <param name="args">Arguments to fill in <paramref name="format"/>.</param>
        public AccessException(string format, params object[] args)
            :
            base(format, args)
            { }

        /// <summary>
        /// Initializes an <see cref="AccessException"/> instance
        /// using a custom message and inner exception.
        /// </summary>
        /// <param name="message">A user-friendly string describing
        /// the actual error.</param>
        /// <param name="ex">The inner, root cause exception (may not be
        /// shown to the user).</param>
        public AccessException(string message, Exception ex)
            :
            base(message, ex)
            { }

        /// <summary>
        /// Initializes an <see cref="AccessException"/> instance
        /// using a formattable custom message and inner exception.
        /// </summary>
        /// <param name="innerException">The inner, root cause exception (may not be
        /// shown to the user).</param>
        /// <param name="format">A format string, of which the result will 
        /// be a user-friendly string describing the actual error.</param>
        /// <param name="args">Arguments to fill in <paramref name="format"/>.</param>
        public AccessException(Exception innerException, string format, params object[] args)
            :
            base(innerException, format, args)
            { }

        /// <summary>
        /// Initializes an <see cref="AccessException"/> instance
        /// using serialized data.
        /// </summary>
        /// <param name="info">The data describing this instance.</param>
        /// <param name="context">Context for this instance's deserialization.</param>
        protected AccessException(
            System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context
            )
            :
            base(info, context)
            { }

        #endregion
    }
}
