/*
 * Defines the exception for when no key is available; each constructor passes its message, format
 * arguments or inner exception unchanged to the IDDataException base.
 */
using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace TelmeVan.Data
{
    [Serializable]
    public class NoAvailableKeyException : IDDataException
    {
        /// <summary>
        /// With no arguments, the message is the fixed text "No available key Error".
        /// </summary>
        public NoAvailableKeyException() : base("No available key Error")
        {

        }
        public NoAvailableKeyException(string message) : base(message)
        {

        }
        public NoAvailableKeyException([Localizable(false)] string format, params object[] args) : base(format, args)
        {

        }
        public NoAvailableKeyException(string message, Exception ex) : base(message, ex)
        {

        }
        public NoAvailableKeyException(Exception innerException, string format, params object[] args) : base(innerException, format, args)
        {

        }
        /// <summary>
        /// Runtime serialization uses this constructor to rebuild the exception from
        /// SerializationInfo.
        /// </summary>
        protected NoAvailableKeyException(SerializationInfo info, StreamingContext context) : base(info, context)
        {

        }
    }
}
