using System;
using System.Runtime.Serialization;

namespace TelmeVan.Eventing
{
    /// <summary>
    /// When thrown, indicates a problem occurred working with the event service
    /// (e.g. sending or receiving events).
    /// </summary>
    [Serializable]
    public class RaiseEventException : TelmeVanException
    {
        /// <summary>
        /// Constructs an instance of this class with a generic error message.
        /// </summary>
        public RaiseEventException() : base("Raise Exception Error") {}

        /// <summary>
        /// Constructs an instance of this class with the specified detail message.
        /// </summary>
        /// <param name="message">the detail message</param>
        public RaiseEventException(string message) : base(message) {}

        /// <summary>
        /// Constructs an instance of this class with the specified detail message.
        /// </summary>
        /// <param name="format">the detail message formatter</param>
        /// <param name="args">the detail message arguments</param>
        public RaiseEventException(string format, params object[] args) : base(format, args) {}

        /// <summary>
        /// Constructs an instance of this class with the specified detail message.
        /// </summary>
        /// <param name="message">the detail message</param>
        /// <param name="ex">the inner exception</param>
        public RaiseEventException(string message, Exception ex)
            : base(message, ex) {}

        /// <summary>
        /// Constructs an instance of this class with the specified detail message.
        /// </summary>
        /// <param name="innerException">details the exception that's the inner exception of this one</param>
        /// <param name="format">details about what the error is - String.Format() style</param>
        /// <param name="args">for formatting "format" - String.Format() style</param>
        public RaiseEventException(Exception innerException, [System.ComponentModel.Localizable(false)]string format, params object[] args)
            : base(innerException, format, args) {}

        /// <summary>
        /// Serves the needs of the .NET architecture for serialization of managed objects,
        /// one that supports full-trust and partial-trust applications through the new .NET
        /// "Code Access Security" (CAS) mechanism.
        /// </summary>
        /// <param name="info">An object that holds all the data needed to serialize or deserialize 
        /// the current Object.
        /// </param>
        /// <param name="context">(Reserved) Describes the source and destination of the 
        /// serialized stream specified by info.
        /// </param>
        /// <exception cref="SerializationException">The class name is null 
        /// or System.Exception.HResult is zero (0).
        /// </exception>
        /// <exception cref="ArgumentNullException">The info parameter is null.
        /// </exception>
        protected RaiseEventException(SerializationInfo info, StreamingContext context)
            : base(info, context) {}
    }
}
