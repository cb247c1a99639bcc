/*
 * Exception type for the meta services area, derived from ServicesException; every constructor
 * passes its arguments straight to the matching base constructor.
 */
using System;
using System.ComponentModel;
using System.Runtime.Serialization;
namespace TelmeVan.Services.Meta
{
    [Serializable]
    public class ServicesMetaException : ServicesException
    {
        /// <summary>
        /// Uses a fixed default message when the caller gives none.
        /// </summary>
        public ServicesMetaException()
            : base("Services Meta Error")
        {
 
        }
        public ServicesMetaException(string format, params object[] args)
            : base(format, args)
        {
        }
        public ServicesMetaException(string message, Exception ex)
            : base(message, ex)
        {
        }
        public ServicesMetaException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args)
        {
        }
        /// <summary>
        /// Deserialization constructor that goes with the Serializable attribute, so the exception
        /// can be rebuilt from serialized data.
        /// </summary>
        protected ServicesMetaException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        /// <summary>
        /// Localizable(false) marks the message as text that localization tools should not
        /// translate.
        /// </summary>
        public ServicesMetaException([Localizable(false)] string message)
            : base(message)
        {
        }
    }
}
