using System;
using System.Runtime.Serialization;
using System.ComponentModel;

namespace TelmeVan.Settings.CachingProviders
{
    /// <summary>
    /// Class that defines an exception for a Caching Provider
    /// </summary>
    [Serializable()]
    public class CachingException : TelmeVanException
    {
        #region Constructors

        /// <summary>
        /// Default constructor
        /// </summary>
        public CachingException()
            : base("An error has occurred while caching a configuration section.  Caching will no longer occur for this section")
        {

        }

        /// <summary>
        /// The delegate of the same constructor of the base class
        /// </summary>
        /// <param name="message"></param>
        public CachingException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// The delegate of the same constructor of the base class
        /// </summary>
        /// <param name="format"></param>
        /// <param name="args"></param>
        public CachingException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// The delegate of the same constructor of the base class
        /// </summary>
        /// <param name="message"></param>
        /// <param name="ex"></param>
        public CachingException([Localizable(false)] string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// The delegate of the same constructor of the base class
        /// </summary>
        /// <param name="format"></param>
        /// <param name="args"></param>
        /// <param name="innerException"></param>
        public CachingException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>
        /// The delegate of the same constructor of the base class
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected CachingException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }


        #endregion Constructors

    }
}
