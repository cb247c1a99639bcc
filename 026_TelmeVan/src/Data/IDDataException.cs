/*
 * Common base for the data exceptions: Create, Read, Update, Delete and Fatal data exceptions all
 * derive from it, so catching it catches all five. It derives from TelmeVanException and forwards
 * every constructor to the matching one there. The parameterless form uses "Data Error".
 */
using System;
using System.Runtime.Serialization;
using System.ComponentModel;

namespace TelmeVan.Data
{
    [Serializable]
    public class IDDataException : TelmeVanException
    {
        public IDDataException()
            : base("Data Error")
        {
        }

        public IDDataException(
              [Localizable(false)] string message)
            : base(message)
        {
        }

        public IDDataException(string format, params object[] args)
            : base(format, args)
        {
        }

        public IDDataException(string message, Exception ex)
            : base(message, ex)
        {
        }

        public IDDataException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>
        /// Lets the serializable exception be rebuilt when deserialized.
        /// </summary>
        protected IDDataException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
