/*
 * Defines the general licensing initialization failure as a subtype of LicensingException.
 * LicensingGetInitialInfoException derives from it, so a catch of this type covers that case too.
 * Every constructor forwards unchanged to LicensingException, except the parameterless one, which
 * passes the fixed text "Licensing Initialization Failure".
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Serializable allows instances to be serialized. SuppressMessage disables analysis rule
    /// CA1032 for this class alone.
    /// </summary>
    [Serializable, SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class LicensingInitializationFailureException : LicensingException
    {
        #region constructors and destructor

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingInitializationFailureException()
            : base("Licensing Initialization Failure")
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingInitializationFailureException([Localizable(false)]string message)
            : base(message)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingInitializationFailureException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingInitializationFailureException(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingInitializationFailureException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args) { }

        /// <summary>
        /// The serializer uses this constructor during deserialization. It is protected so that
        /// subclasses such as LicensingGetInitialInfoException can chain their own serialization
        /// constructors to it, as that class does.
        /// </summary>
        protected LicensingInitializationFailureException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) :
            base(info, context) { }
        #endregion
    }
}
