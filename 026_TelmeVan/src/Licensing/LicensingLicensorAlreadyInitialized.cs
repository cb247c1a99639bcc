/*
 * Defines the exception that signals a licensor has already been initialized. It derives directly
 * from LicensingException and adds nothing beyond constructors. Those constructors forward their
 * message, format arguments or inner exception unchanged, and the parameterless one supplies the
 * fixed text "Licensing Licensor Already Initialized".
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Marked Serializable so instances can be serialized, with the analysis rule on standard
    /// exception constructors suppressed for this type.
    /// </summary>
    [Serializable, SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class LicensingLicensorAlreadyInitialized : LicensingException
    {
        #region constructors and destructor

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitialized()
            : base("Licensing Licensor Already Initialized")
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitialized(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitialized(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitialized(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingLicensorAlreadyInitialized(Exception innerException, string format, params object[] args)
            : base(innerException, format, args) { }

        /// <summary>
        /// Invoked by the serializer to rebuild a serialized instance; all restored state comes
        /// from the base chain, since this class holds no fields.
        /// </summary>
        protected LicensingLicensorAlreadyInitialized(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : 
            base(info, context) { }

        #endregion
    }
}
