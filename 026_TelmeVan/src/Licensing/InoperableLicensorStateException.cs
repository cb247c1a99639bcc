/*
 * Defines an exception type for a licensor left in an unusable state, with no fields or behaviour
 * of its own. Each constructor only passes its arguments on to LicensingException, which handles
 * the message, the format arguments and the inner exception. Because it derives from
 * LicensingException, a handler that catches LicensingException or TelmeVanException also catches
 * this type.
 */
using System;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Serializable and the protected serialization constructor together let instances be
    /// serialized and rebuilt. The parameterless constructor passes on no message, while several of
    /// the sibling licensing exceptions supply a fixed default text.
    /// </summary>
    [Serializable]
    public class InoperableLicensorStateException : LicensingException
    {
        #region constructors and destructor

        /// <summary>
        /// Constructor
        /// </summary>
        public InoperableLicensorStateException()
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public InoperableLicensorStateException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public InoperableLicensorStateException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public InoperableLicensorStateException(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public InoperableLicensorStateException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args)
        {
        }
        /// <summary>
        /// Constructor
        /// </summary>		
        protected InoperableLicensorStateException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }

        #endregion
    }
}
