/*
 * Defines the exception that signals a licensor is already part-way through initializing. It
 * differs from LicensingLicensorAlreadyInitialized only in its default message. Both derive
 * directly from LicensingException rather than from each other, so a handler that catches one does
 * not catch the other.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Serializable, with analysis rule CA1032 suppressed here; the parameterless constructor below
    /// passes the fixed text "Licensing Licensor Already Initializing".
    /// </summary>
    [Serializable, SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class LicensingLicensorAlreadyInitializingException : LicensingException
    {
        #region constructors and destructor

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitializingException()
            : base("Licensing Licensor Already Initializing")
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitializingException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitializingException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitializingException(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitializingException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args) { }

        /// <summary>
        /// Deserialization constructor, protected so only the serializer and subclasses reach it;
        /// it restores state entirely through LicensingException.
        /// </summary>
        protected LicensingLicensorAlreadyInitializingException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) :
            base(info, context) { }

        #endregion
    }
}
