/*
 * Defines the licensing exception for a user who is already logged on. It is a direct subtype of
 * LicensingException with no fields, and every constructor forwards its arguments unchanged. The
 * parameterless constructor sets no message, so callers that need readable text should use one of
 * the message or format overloads.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Serializable lets instances be serialized; SuppressMessage turns off analysis rule CA1032
    /// for this class only.
    /// </summary>
    [Serializable, SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class LicensingUserAlreadyLoggedOnException : LicensingException
    {
        #region constructors and destructor

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingUserAlreadyLoggedOnException()
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingUserAlreadyLoggedOnException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingUserAlreadyLoggedOnException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingUserAlreadyLoggedOnException(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingUserAlreadyLoggedOnException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args) { }

        /// <summary>
        /// The serializer calls this when deserializing an instance, and the base chain restores
        /// all of the state.
        /// </summary>
        protected LicensingUserAlreadyLoggedOnException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) :
            base(info, context) { }

        #endregion
    }
}
