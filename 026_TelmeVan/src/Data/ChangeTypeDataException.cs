using System;
using System.Runtime.Serialization;

namespace TelmeVan.Data
{
    /// <summary>
    /// When thrown, indicates an error has occurred with a type change of one of the index 
    /// tables or the actual data table referenced by the table index.
    /// </summary>
    [Serializable]
    public class ChangeTypeDataException : IDDataException
    {
        /// <summary>
        /// Constructs an instance of this class with a generic error message.
        /// </summary>
        public ChangeTypeDataException() : base("Change Type Data Error") {}

        /// <summary>
        /// Constructs an instance of this class with the specified detail message.
        /// </summary>
        /// <param name="message">the detail message</param>
        public ChangeTypeDataException(string message) : base(message) {}

        /// <summary>
        /// Constructs an instance of this class with the specified detail message.
        /// </summary>
        /// <param name="format">the detail message formatter</param>
        /// <param name="args">the detail message arguments</param>
        public ChangeTypeDataException(string format, params object[] args) : base(format, args) {}

        /// <summary>
        /// Constructs an instance of this class with the specified detail message.
        /// </summary>
        /// <param name="message">the detail message</param>
        /// <param name="ex">the inner exception</param>
        public ChangeTypeDataException(string message, Exception ex)
            : base(message, ex) {}

        /// <summary>
        /// Constructs an instance of this class with the specified detail message.
        /// </summary>
        /// <param name="innerException">details the exception that's the inner exception of this one</param>
        /// <param name="format">details about what the error is - String.Format() style</param>
        /// <param name="args">for formatting "format" - String.Format() style</param>
        public ChangeTypeDataException(System.Exception innerException, [System.ComponentModel.Localizable(false)]string format, params object[] args)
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
        protected ChangeTypeDataException(SerializationInfo info, StreamingContext context)
            : base(info, context) {}
    }
}
