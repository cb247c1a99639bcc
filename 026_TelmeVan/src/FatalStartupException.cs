/*
 * Exception type for fatal startup errors; it adds nothing and hands every argument to
 * TelmeVanException.
 */
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System;
using System.Runtime.Serialization;

namespace TelmeVan
{
    [Serializable]
    public class FatalStartupException : TelmeVanException
    {
        #region Constructors
        /// <summary>
        /// Supplies a fixed default message.
        /// </summary>
        public FatalStartupException() : base("Fatal Startup Error") { }
        
        public FatalStartupException(string message) : base(message) { }
        
        public FatalStartupException(string format, params object[] args) : base(format, args) { }
        
        public FatalStartupException([System.ComponentModel.Localizable(false)]string message, Exception ex) : base(message, ex) { }

        /// <summary>
        /// The inner exception comes first because a params array must be the last parameter.
        /// </summary>
        public FatalStartupException(Exception innerException, string format, params object[] args) : base(innerException, format, args) { }

        #endregion
        
        /// <summary>
        /// Serialization constructor that lets the type be rebuilt on deserialization.
        /// </summary>
        protected FatalStartupException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
