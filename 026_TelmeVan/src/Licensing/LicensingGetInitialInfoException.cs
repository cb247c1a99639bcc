/*
 * Defines the failure raised while initial licensing information is being fetched. It derives from
 * LicensingInitializationFailureException, so a catch for general initialization failures also
 * catches this case. Its constructors forward to that base, and the parameterless one supplies its
 * own fixed message in place of the base default.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// The SuppressMessage attribute silences code-analysis rule CA1032 for this type only.
    /// Serializable works with the protected constructor further down.
    /// </summary>
    [Serializable, SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class LicensingGetInitialInfoException : LicensingInitializationFailureException
    {
        #region constructors and destructor

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingGetInitialInfoException()
            : base("Failure getting initial licensing information.")
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingGetInitialInfoException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingGetInitialInfoException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingGetInitialInfoException(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public LicensingGetInitialInfoException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args) { }

        /// <summary>
        /// The serializer calls this constructor when it rebuilds an instance. It must keep
        /// chaining to the base constructor, because state such as the message and inner exception
        /// is restored there; this class adds no fields of its own to read back.
        /// </summary>
        protected LicensingGetInitialInfoException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) :
            base(info, context) { }
        #endregion
    }
}
